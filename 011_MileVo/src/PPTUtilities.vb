Imports CyraVik.Common.Application

Public Class PPTUtilities

    Public Shared Function GetActivePpt() As PowerPoint.Presentation

        'Be sure to set the current presentation object 
        Return Globals.PresentationPro.PPTApp.ActivePresentation

    End Function

    ''' <summary>
    ''' Get the Object_ID of the current active slide in pro
    ''' </summary>
    ''' <returns>Integer representing the current slide_id being worked on</returns>
    ''' <remarks></remarks>
    Public Shared Function GetActiveSlideID() As Integer
        ' Any failure reading the selection, such as having no slide selected, falls back to the
        ' first slide. An empty presentation makes that fallback throw as well.
        Try
            Return Globals.PresentationPro.PPTApp.ActiveWindow.Selection.SlideRange.SlideID
        Catch
            'Some weird thing is happening so grab the first slide id since we can't grab active
            Return Globals.PresentationPro.PPTApp.ActivePresentation.Slides(1).SlideID
        End Try
    End Function

    ''' <summary>
    ''' Gets the active slide number of the current active slide
    ''' </summary>
    ''' <returns>An integer representing the active slide number</returns>
    ''' <remarks></remarks>
    Public Shared Function GetActiveSlideNumber() As Integer
        Try
            ' Uses the same fallback as GetActiveSlideID, so the ID and the number describe the
            ' same slide.
            Return Globals.PresentationPro.PPTApp.ActiveWindow.Selection.SlideRange.SlideNumber
        Catch
            Return Globals.PresentationPro.PPTApp.ActivePresentation.Slides(1).SlideNumber
        End Try
    End Function

    Public Shared Function GetCustomDocumentProperty(ByVal prop As String) As String
        'Get a custom document property by name.  It will return error if document properties do not exist.

        Dim props As Object = GetActivePpt.CustomDocumentProperties
        ' CustomDocumentProperties is a late-bound COM object, so Item and Value are read by
        ' reflection. A property name that does not exist throws.
        Dim prop_val As Object = props.GetType().InvokeMember("Item", Reflection.BindingFlags.GetProperty, Nothing, props, New Object() {prop})

        Return prop_val.GetType().InvokeMember("Value", Reflection.BindingFlags.GetProperty, Nothing, prop_val, New Object() {}).ToString

    End Function

    Public Shared Sub SetScalePct(ByVal frm As Windows.Forms.Form)

        'Sets the display scale % of the PP Pane so it adjusts for the users settings
        Using gr As System.Drawing.Graphics = frm.CreateGraphics

            ' 96 DPI counts as 100%, so a display at 144 DPI gives a ScalePct of 1.5.
            Globals.PresentationPro.ScalePct = gr.DpiX / 96
        End Using

    End Sub

    Public Shared Sub SetScalePct(ByVal frm As Windows.Forms.UserControl)

        'Sets the display scale % of the PP Pane so it adjusts for the users settings
        Using gr As System.Drawing.Graphics = frm.CreateGraphics

            Globals.PresentationPro.ScalePct = gr.DpiX / 96
        End Using

    End Sub

    ''' <summary>
    ''' Returns PowerPoint Major Version installed on this user's computer
    ''' </summary>
    ''' <returns>Integer of PowerPoint Application Major Version</returns>
    ''' <remarks></remarks>
    Public Shared Function GetPowerPointMajorVersion() As Integer

        ' This reads the version of the host process, which is PowerPoint itself, not of the
        ' add-in assembly.
        Return Diagnostics.FileVersionInfo.GetVersionInfo(Diagnostics.Process.GetCurrentProcess.MainModule.FileName).ProductMajorPart()

    End Function

    Public Shared Function GetOfficeThemeColor() As Integer
        'This registry key is the same in 2010 & 2013, but in old versions of Office (2003), it's different
        Dim HKCU_Office_Common As String = "Software\Microsoft\Office\" & GetPowerPointMajorVersion & ".0\Common"
        Dim ThemeKey As String
        ' Major versions up to 12 store the theme under "Theme". Later versions use "UI Theme"
        ' under the same Common key.
        If GetPowerPointMajorVersion() <= 12 Then
            ThemeKey = "Theme"
        Else
            ThemeKey = "UI Theme"
        End If
        ' If the theme value is missing from the key, the result is 0.
        Using key As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(HKCU_Office_Common)
            Return CInt(key.GetValue(ThemeKey, 0))
        End Using
    End Function

    Public Shared Sub CollectGarbage()
        System.GC.Collect()
        ' The first pass queues finalizers. Once they have run, the second pass can free the
        ' objects they released, such as COM wrappers.
        System.GC.WaitForPendingFinalizers()

        'Have to call GC twice because of thread timing,
        'or the finalizer hasn't run yet!
        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()

    End Sub

End Class
