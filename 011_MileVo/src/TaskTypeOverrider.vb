' Changes the task type of selected shapes, or of any given shapes, and optionally restyles them
' to the slide's default style for the new type. Selection goes to the array overload, which calls
' the single-shape method for each shape. With matchLegend, a grouped shape is first reduced to
' its main shape by GetTempShape, and its type, override marker, style, chevron clip and saved
' text formatting are applied in that order. For the selection, the slide-wide z-order, dependency
' lines and reference connectors are then rebuilt.
Option Explicit On
Option Infer On

Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.CompilerServices


Public Class TaskTypeOverrider

    Public Shared Sub OverrideSelectedTaskShapeTypes(overridingType As String, matchLegend As Boolean)
        Dim shps() As PowerPoint.Shape = GetSelectedShapesList.ToArray
        OverrideTaskShapeTypes(shps, overridingType, matchLegend)

        ' The slide-wide rebuild runs once, after every shape has been restyled, because restyling
        ' can ungroup shapes and replace the shape objects.
        If matchLegend = True Then
            Dim pres As PowerPoint.Presentation = GetActivePpt()
            Dim slideID As Integer = GetActiveSlideID()

            Task.SendEverythingToBack(pres, slideID)
            Dependencies.ReconnectDependencyLines(pres, slideID)
            Task.ReconnectReferenceConnectors(pres, slideID)
        End If
    End Sub

    Public Shared Sub OverrideTaskShapeTypes(shps() As PowerPoint.Shape, overridingType As String, matchLegend As Boolean)
        For Each s As PowerPoint.Shape In shps
                OverrideTaskShapeType(s, overridingType, matchLegend)
        Next
    End Sub


    ''' <summary>
    ''' Changes only BRASATEC task shapes that are editable. Without matchLegend, only the type and
    ''' the MSP code field change and the look stays as it is.
    ''' </summary>
    Public Shared Sub OverrideTaskShapeType(s As PowerPoint.Shape, overridingType As String, matchLegend As Boolean)
        If s Is Nothing Then Return
        If Not (Task.ShapeIsSSITaskShape(s) And Task.TaskShapeIsEditable(s)) Then Return

        If matchLegend = True Then
            ' Text formatting is captured before the grouped items are removed and the style is
            ' applied, then restored last.
            Dim txtProp As New TextProperties(s)

            Dim pres As PowerPoint.Presentation = GetShapePresentation(s)
            Dim slideID As Integer = GetShapeSlideID(s)

            Dim defaultShapeStyles As ShapeStyles = Task.GetDeafultTaskShapeStyles(pres, slideID, overridingType)
            Dim isChevronShape As Boolean

            ' Chevron status is read from the name now (case-insensitive) and used after restyling
            ' to clip the shape again against the timeline.
            If s.Name.ToLower.Contains("chevron") Then isChevronShape = True

            ' A milestone whose new type's default style is not a milestone shape takes the
            ' Milestone legend shape style instead, so it keeps milestone geometry.
            If Task.IsTaskTypeAMilestoneType(s) = True AndAlso ShapeStyles.ShapeStyleIsMilestoneShape(defaultShapeStyles.ShapeStyle) = False Then defaultShapeStyles.ShapeStyle = Globals.PresentationPro.Defaults("Milestone").LegendShapeStyle

            Dim tempShape As PowerPoint.Shape = GetTempShape(pres, slideID, s)

            Task.UpdateTaskShapeType(tempShape, GetNewTaskType(tempShape, overridingType))

            ' Both branches write the same override marker into the MSP code field.
            Task.UpdateTaskShapeMSPCodeField(tempShape, "BRASATECOverride")

            tempShape = defaultShapeStyles.SetShapeStyles(tempShape)

            If isChevronShape = True Then Task.ClipTaskNoMessages(Timeline.ReturnTimelineObject(pres, slideID), tempShape)

            txtProp.SetTextProperties(tempShape)
        Else
            Task.UpdateTaskShapeType(s, GetNewTaskType(s, overridingType))
            Task.UpdateTaskShapeMSPCodeField(s, "BRASATECOverride")
        End If
    End Sub

    ''' <summary>
    ''' For a grouped shape, the main shape gets the Top and Height of the second group item, then
    ''' the grouped items are removed. The shape is then fetched again by its stored task ID.
    ''' Ungrouped shapes are returned as they are.
    ''' </summary>
    Private Shared Function GetTempShape(pres As PowerPoint.Presentation, slideID As Integer, s As PowerPoint.Shape) As PowerPoint.Shape

        Dim shpID As Integer = Task.GetTaskShapeID(s)

        If s.HasGroupedItems Then
            Dim mainShape As PowerPoint.Shape = Task.GetGroupedTaskMainShape(s)
            mainShape.Top = s.GroupItems.Item(2).Top
            mainShape.Height = s.GroupItems.Item(2).Height

            Task.RemoveTaskShapeGroupedItems(s)

            Return Task.GetTaskShapeByID(pres, slideID, shpID)
        Else
            Return s
        End If
    End Function

    ''' <summary>
    ''' A milestone shape keeps its secondary type unless the new type itself contains "milestone".
    ''' For example, new type "Task" on a milestone with secondary "Complete" gives "Task/Complete",
    ''' while "Milestone" stays "Milestone".
    ''' </summary>
    Private Shared Function GetNewTaskType(s As PowerPoint.Shape, newPrimaryType As String) As String
        Dim typeToSet As String = newPrimaryType

        If Task.IsTaskTypeAMilestoneType(s) = True AndAlso typeToSet.ToLower.Contains("milestone") = False Then
            typeToSet &= "/" & Task.GetTaskShapeSecondaryType(s)
        End If

        Return typeToSet
    End Function
End Class
