' Declares the fields of a Windows Forms user control: its designer controls, editing flags,
' split-container references and option holder, two fixed panel heights, a constructor and
' disposal. The constructor calls InitializeComponent. Dispose releases the component container
' and then the base control. Fields with initializers get those values when the object is built;
' the rest stay Nothing until assigned.
Option Explicit On
Option Infer Off

Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools
Imports Microsoft.VisualBasic.CompilerServices
Imports CyraVik.Common.Forms
Imports CyraVik.WPF.Extended
Imports FentaLin
Imports CyraVik.Common
Imports CyraVik.Common.Framework
Imports CyraVik.WPF.ColumnDefinitions

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class TaskToolsUC
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach to these controls with Handles clauses, and assigning a new
    ''' control to one of these fields moves those handlers to the new instance.
    ''' </summary>
    Friend WithEvents lblShapeFill As Label
    Friend WithEvents radGradientFill As RadioButton
    Friend WithEvents Label12 As Label
    Friend WithEvents radSolidFill As RadioButton
    Friend WithEvents lblFillColor As Label
    Friend WithEvents btnSelectFillColor As Button
    Friend WithEvents tab2ShapeTextOptions As TabPage
    Friend WithEvents cboFontSize As ComboBox
    Friend WithEvents Label22 As Label
    Friend WithEvents chkUnderline As CheckBox
    Friend WithEvents chkItalic As CheckBox
    Friend WithEvents chkBold As CheckBox
    Friend WithEvents btnSelectFontColor As Button
    Friend WithEvents lblFontColor As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents chkFollowLegend As CheckBox
    Friend WithEvents chkAddLegend As CheckBox
    Friend WithEvents spltAdvancedOptions As SplitContainer
    Friend WithEvents Label3 As Label
    Friend WithEvents btnShowAdvancedOptions As Button
    Friend WithEvents btnMake As Button
    Friend WithEvents lblBasicsTextAlignment As Label
    Friend WithEvents cboTextAlignment As ComboBox
    Friend WithEvents lblRightShapeColor As Label
    Friend WithEvents lblRightShapeFillColor As Label
    Friend WithEvents btnSelectRightShapeColor As Button
    Friend WithEvents lblLeftShapeColor As Label
    Friend WithEvents lblLeftShapeFillColor As Label
    Friend WithEvents btnSelectLeftShapeColor As Button
    Friend WithEvents numGanttLineWidth As NumericUpDown
    Friend WithEvents Label2 As Label
    Friend WithEvents radManuallyEntry As RadioButton
    Friend WithEvents radLinkToMSP As RadioButton
    Friend WithEvents panelMSProjectLink As Panel
    Friend WithEvents Label8 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents txtMSPLinkUIDs As TextBox
    Friend WithEvents cboMSPCodeField As ComboBox
    Friend WithEvents cboMSPNameField As ComboBox
    Friend WithEvents Label7 As Label
    Friend WithEvents panelManualEntry As Panel
    Friend WithEvents lblMSPGanttTextField As Label
    Friend WithEvents cboMSPGanttTextField As ComboBox
    Friend WithEvents cboMSProjectFileNames As ComboBox
    Friend WithEvents Label9 As Label
    Friend WithEvents btnBrowseForMSPFile As Button

    ''' <summary>
    ''' Public and False by default, so other code in the program can set it before the control is
    ''' used.
    ''' </summary>
    Public EditingExisting As Boolean = False
    ''' <summary>
    ''' Starts True for each new instance.
    ''' </summary>
    Dim firstTimeOpening As Boolean = True

    Dim taskShapeStyle As String = ""
    ''' <summary>
    ''' None of these containers is created here, so each is Nothing until assigned.
    ''' </summary>
    Dim basicsSplitContainer As UCSplitContainer
    Dim displaySplitContainer As UCSplitContainer
    Dim marginAndHeightSplitContainer As UCSplitContainer
    Dim datesSplitContainer As UCSplitContainer
    Dim advOptionsSplitContainer As UCSplitContainer

    Dim shapeStylesSplitContainer As UCSplitContainer
    Dim shapeFillSplitContainer As UCSplitContainer
    Dim shapeOutlineSplitContainer As UCSplitContainer
    Dim shapeEffectsSplitContainer As UCSplitContainer


    Dim advOps As AdvancedTaskOptions

    ''' <summary>
    ''' Public and Nothing until a shape is assigned, so any code reading it must allow for no
    ''' shape.
    ''' </summary>
    Public _existingTask As PowerPoint.Shape


    ''' <summary>
    ''' Constants cannot change at run time. The second height is 33 greater than the first (185 −
    ''' 152).
    ''' </summary>
    Const MANUALENTRYBASICSPANELHEIGHT As Int32 = 152
    Const MSPENTRYBASICSPANELHEIGHT As Int32 = 185

    ''' <summary>
    ''' InitializeComponent runs first, as is usual for designer-built controls, before any other
    ''' setup.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base control is disposed even if disposing the component
        ' container throws.
        Try
            ' When disposing is False, managed objects are left alone. The Nothing check covers
            ' the case where no container was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
