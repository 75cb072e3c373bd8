' Converts colours between VB RGB integers (red in the low byte) and .NET ARGB integers, and
' darkens or lightens RGB values. It also opens the modal colour picker seeded with a current
' colour and reads back the chosen colour. For WPF, it wraps ARGB values as SolidColorBrush values
' inside BRASATECColor objects. BitConverter.GetBytes is relied on to give the low byte first.
Imports System.Drawing
Imports System.Windows.Forms
Imports CyraVik.Common.Extensions
Imports CyraVik.WPF.Extended

Public Class ColorUtilities

    ''' <summary>
    ''' Reads byte 0 as red, so RGB(255,128,0), stored as &amp;H0080FF, shows as R255 G128 B0. The
    ''' text is cleared so the label acts as a colour swatch.
    ''' </summary>
    Public Shared Sub SetLabelColor(lbl As Label, rgbColor As Integer)
        Dim byteColor() As Byte
        byteColor = BitConverter.GetBytes(rgbColor)
        lbl.Text = ""
        lbl.BackColor = System.Drawing.Color.FromArgb(CInt(byteColor(0)), CInt(byteColor(1)), CInt(byteColor(2)))
    End Sub


    ''' <summary>
    ''' FromArgb with three components sets alpha to 255, so the result is always opaque.
    ''' </summary>
    Public Shared Function RGBtoARGB(RgbInt As Integer) As Integer
        Dim byteColor() As Byte = BitConverter.GetBytes(RgbInt)
        Return System.Drawing.Color.FromArgb(CInt(byteColor(0)), CInt(byteColor(1)), CInt(byteColor(2))).ToArgb
    End Function
    ''' <summary>
    ''' Drops the alpha byte and reverses the order: ARGB byte 2 is red, and it goes to the low byte
    ''' of the RGB result.
    ''' </summary>
    Public Shared Function ARGBToRGB(Argb As Integer) As Integer
        Dim color() As Byte = BitConverter.GetBytes(Argb)
        Return RGB(CInt(color(2)), CInt(color(1)), CInt(color(0)))
    End Function

    ''' <summary>
    ''' Multiplies the red, green and blue bytes by shade. For example, 200 with shade 0.5 gives
    ''' 100. A shade that pushes a channel past 255 throws on the Byte assignment.
    ''' </summary>
    Public Shared Function ShadeRGB(currentRGB As Integer, shade As Double) As Integer
        Dim color() As Byte = BitConverter.GetBytes(currentRGB)
        For i As Integer = 0 To 2
            color(i) = color(i) * shade
        Next
        Return RGB(color(0), color(1), color(2))
    End Function

    ''' <summary>
    ''' Moves each channel toward 255 by the fraction tint. For example, 100 with tint 0.5 gives
    ''' 177.5, which rounds to 178.
    ''' </summary>
    Public Shared Function TintRGB(currentRGB As Integer, tint As Double) As Integer
        Dim color() As Byte = BitConverter.GetBytes(currentRGB)
        For i As Integer = 0 To 2
            color(i) = color(i) + ((255 - color(i)) * tint)
        Next
        Return RGB(color(0), color(1), color(2))
    End Function

    ''' <summary>
    ''' Shows the picker modally over the PowerPoint window. Its colour is read back before Dispose,
    ''' because the label being read belongs to the form.
    ''' </summary>
    Public Shared Sub SelectAndSetLabelFillColor(lbl As Label)
        Dim frm As New frmColorPicker

        frm.lblSelectedColor.BackColor = lbl.BackColor

        frm.ShowCenteredIn(PresentationPro.PPTWindow, True)

        lbl.BackColor = frm.lblSelectedColor.BackColor

        frm.Dispose()
    End Sub


    ''' <summary>
    ''' Seeds the picker from an ARGB value and returns whatever colour the picker label holds when
    ''' the dialog closes.
    ''' </summary>
    Public Shared Function OpenColorPickerFormAndSelectColor(currentColARGB As Integer) As Drawing.Color
        Dim frm As New frmColorPicker

        frm.lblSelectedColor.BackColor = Color.FromArgb(currentColARGB)

        Dim col As System.Drawing.Color

        frm.ShowCenteredIn(PresentationPro.PPTWindow, True)

        col = frm.lblSelectedColor.BackColor

        frm.Dispose()

        Return col
    End Function

    ''' <summary>
    ''' A new Random is built on every call, and the three components give an opaque colour.
    ''' </summary>
    Public Shared Function GetRandomColorARGB() As Integer
        Dim rand = New Random()
        Dim col1 As Integer = rand.Next(256)
        Dim col2 As Integer = rand.Next(256)
        Dim col3 As Integer = rand.Next(256)

        Return Color.FromArgb(col1, col2, col3).ToArgb

    End Function


    ''' <summary>
    ''' Maps bytes 3 to 0 to alpha, red, green and blue.
    ''' </summary>
    Private Shared Function ARGBtoSolidColorBrush(ARGBInt As Integer) As System.Windows.Media.SolidColorBrush
        Dim byteColor() As Byte = BitConverter.GetBytes(ARGBInt)

        Return New System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromArgb(byteColor(3), byteColor(2), byteColor(1), byteColor(0)))
    End Function

    Public Shared Function ARGBtoSSIColor(ARGBInt As Integer) As BRASATECColor
        Dim mySSIColor As New BRASATECColor

        mySSIColor.Value = ARGBtoSolidColorBrush(ARGBInt)

        Return mySSIColor
    End Function

    ''' <summary>
    ''' Converts the RGB value to opaque ARGB first, so the brush never carries transparency.
    ''' </summary>
    Public Shared Function RGBtoSSIColor(RGBInt As Integer) As BRASATECColor
        Dim mySSIColor As New BRASATECColor
        mySSIColor.Value = ARGBtoSolidColorBrush(RGBtoARGB(RGBInt))

        Return mySSIColor
    End Function
End Class
