' Draws and maintains arrow connectors between task shapes on a PowerPoint slide, and stores each
' link's data in the connector's Name as comma-separated fields. CreateDependencyLink chooses a
' straight or elbow connector from the shapes' horizontal edges. It chooses connection sites from
' each end shape's AutoShape type and vertical order, then attaches and styles the connector.
' ReconnectDependencyLines later reads the stored from and to IDs back out of each name to
' reattach links after shapes move. ReIDDependencyLinks rewrites the stored IDs from what the live
' connector is attached to, and the Get, Update and delete routines all rely on the same name
' layout and marker text.
Imports Microsoft.Office.Core
Imports OPT = Microsoft.Office.Interop.PowerPoint

''' <summary>
''' Has only Shared members and keeps no state of its own; every piece of link data lives in the
''' connector shapes' names on the slide, so any routine can be called on any slide at any time.
''' </summary>
Public Class Dependencies
    ''' <summary>
    ''' FromShape and ToShape may be single shapes or groups. DependencyType is compared in lower
    ''' case against finish-to-start, finish-to-finish, start-to-start and start-to-finish, and is
    ''' stored in the name as passed. LineColorRGB goes straight into ForeColor.RGB and LineWeight
    ''' into Line.Weight.
    ''' </summary>
    Public Shared Sub CreateDependencyLink(FromShape As OPT.Shape, ToShape As OPT.Shape, DependencyType As String, LineColorRGB As Integer, LineWeight As Double)
        Dim shpLink As OPT.Shape
        ' These starting values are replaced at once by the helper results below.
        Dim ConnType As Microsoft.Office.Core.MsoConnectorType = MsoConnectorType.msoConnectorElbow
        Dim BeginConnSite As Integer = 4
        Dim EndConnSite As Integer = 2

        'set line attributes
        ConnType = GetConnectorType(DependencyType, FromShape, ToShape)
        ' The site helpers get the shapes as passed, before the group member swap below, and make
        ' the same swap themselves, so each returned site index refers to the member the connector
        ' is later attached to.
        BeginConnSite = GetBeginConnectionSite(DependencyType, ConnType, FromShape, ToShape)
        EndConnSite = GetEndConnectionSite(DependencyType, ConnType, FromShape, ToShape)

        'Add the new BRASATEC Task Shape
        shpLink = ShapeUtilities.GetShapePresentation(FromShape).Slides.FindBySlideID(ShapeUtilities.GetShapeSlideID(FromShape)).Shapes.AddConnector(ConnType, 0, 0, 0, 0)

        'adjust the from the shape if grouped
        If ShapeUtilities.ShapeIsGroupedShape(FromShape) = True Then
            ' A group whose name contains "w/bar" is attached by member 2 when the type starts
            ' with "start" and by member 3 otherwise; any other group is attached by its first
            ' member.
            If FromShape.Name.ToLower.Contains("w/bar") Then
                If DependencyType.ToLower = "start-to-start" Or DependencyType.ToLower = "start-to-finish" Then
                    FromShape = FromShape.GroupItems(2)
                Else
                    FromShape = FromShape.GroupItems(3)
                End If
            Else
                FromShape = FromShape.GroupItems(1)
            End If
        End If

        If ShapeUtilities.ShapeIsGroupedShape(ToShape) = True Then
            ' The end side mirrors this: member 3 for types ending in "finish", member 2 for the
            ' others. Example: finish-to-finish between two "w/bar" groups begins on the from
            ' group's member 3 and ends on the to group's member 3.
            If ToShape.Name.ToLower.Contains("w/bar") Then
                If DependencyType.ToLower = "finish-to-finish" Or DependencyType.ToLower = "start-to-finish" Then
                    ToShape = ToShape.GroupItems(3)
                Else
                    ToShape = ToShape.GroupItems(2)
                End If
            Else
                ToShape = ToShape.GroupItems(1)
            End If
        End If

        ' The connector was added with zero size at 0,0. BeginConnect and EndConnect move its ends
        ' onto the chosen sites, so its final position comes only from these two calls and the
        ' chosen shapes.
        shpLink.ConnectorFormat.BeginConnect(FromShape, BeginConnSite)
        shpLink.ConnectorFormat.EndConnect(ToShape, EndConnSite)

        ' The arrowhead is set only on the end, so the arrow points at ToShape.
        shpLink.Line.ForeColor.RGB = LineColorRGB
        shpLink.Line.Weight = LineWeight
        shpLink.Line.DashStyle = MsoLineDashStyle.msoLineSolid
        shpLink.Line.EndArrowheadStyle = MsoArrowheadStyle.msoArrowheadStealth

        ' Name layout is "BRASATEC Task Shape,<link Id>,Dependency Link,<from ID>,<to ID>,<type>",
        ' fields 0 to 5. The Get and Update helpers below read fields 1, 3, 4 and 5 by position,
        ' so no field may contain a comma or every later field shifts. FromShape and ToShape are
        ' the group members chosen above, so the stored IDs belong to the shapes the connector is
        ' attached to.
        shpLink.Name = "BRASATEC Task Shape," & shpLink.Id & ",Dependency Link," & Task.GetTaskShapeID(FromShape) & "," & Task.GetTaskShapeID(ToShape) & "," & DependencyType

    End Sub

    ''' <summary>
    ''' Returns a straight connector when the target edge lies no more than 1 point to the right of
    ''' the source edge, and an elbow otherwise. Example for finish-to-start: a from shape at Left
    ''' 100 with Width 50 ends at 150. A to shape at Left 151 gives 151 - 150 = 1 and a straight
    ''' line, and one at Left 200 gives 50 and an elbow. Only the upper bound is tested, so a target
    ''' edge left of the source edge also gives straight. The exception is start-to-finish, which
    ''' uses Math.Abs and so needs the two edges within 1 point either way.
    ''' </summary>
    Private Shared Function GetConnectorType(dependencyType As String, fromShape As OPT.Shape, toShape As OPT.Shape) As MsoConnectorType
        ' A dependency type not matched below keeps the elbow.
        Dim ConnType As MsoConnectorType = MsoConnectorType.msoConnectorElbow
        ' The comparison runs on whatever Task.GetGroupedTaskMainShape returns, whether the caller
        ' passed groups or members. Reassigning these ByVal parameters leaves the caller's
        ' references unchanged.
        fromShape = Task.GetGroupedTaskMainShape(fromShape)
        toShape = Task.GetGroupedTaskMainShape(toShape)

        Select Case dependencyType.ToLower
            Case "finish-to-start"
                If toShape.Left - (fromShape.Left + fromShape.Width) <= 1 Then ConnType = MsoConnectorType.msoConnectorStraight
            Case "finish-to-finish"
                If toShape.Left + toShape.Width - (fromShape.Left + fromShape.Width) <= 1 Then ConnType = MsoConnectorType.msoConnectorStraight
            Case "start-to-start"
                If toShape.Left - fromShape.Left <= 1 Then ConnType = MsoConnectorType.msoConnectorStraight
            Case "start-to-finish"
                If Math.Abs(fromShape.Left - (toShape.Left + toShape.Width)) <= 1 Then ConnType = MsoConnectorType.msoConnectorStraight
        End Select

        Return ConnType
    End Function

    ''' <summary>
    ''' Returns the index of the connection site on the begin shape. Site indices are counted per
    ''' AutoShape, so the same number means a different point on different types, and each listed
    ''' type gets its own branch. With a straight connector the choice depends on whether
    ''' toShape.Top is greater, that is, whether the target sits lower on the slide, since Top grows
    ''' downward. An elbow always takes one fixed site per shape type and type family. Unlisted
    ''' shape types fall to Case Else.
    ''' </summary>
    Private Shared Function GetBeginConnectionSite(dependencyType As String, connectorType As MsoConnectorType, fromShape As OPT.Shape, toShape As OPT.Shape) As Integer
        If ShapeUtilities.ShapeIsGroupedShape(fromShape) = True Then
            ' This is the same member choice CreateDependencyLink makes for the begin.
            If fromShape.Name.ToLower.Contains("w/bar") Then
                'use the bar graphic from the group, i.e., second shape on start to start and start to finish, third shape otherwise
                If dependencyType.ToLower = "start-to-start" Or dependencyType.ToLower = "start-to-finish" Then
                    fromShape = fromShape.GroupItems(2)
                Else
                    fromShape = fromShape.GroupItems(3)
                End If
            Else
                'use the main task shape from the group, i.e., first shape
                fromShape = fromShape.GroupItems(1)
            End If
        End If
        ' Example: finish-to-start from a diamond to a lower task with a straight connector gives
        ' site 3, a higher task gives site 1, and the same pair joined by an elbow gives site 4.
        ' The toShape used in the vertical test is the one passed in, not swapped for a group
        ' member.
        Select Case dependencyType.ToLower
            Case "finish-to-start", "finish-to-finish"
                'based on the type of shape, from which site should connection begin?
                Select Case fromShape.AutoShapeType
                    Case MsoAutoShapeType.msoShapeOval
                        If connectorType = MsoConnectorType.msoConnectorStraight Then
                            If toShape.Top > fromShape.Top Then
                                Return 5
                            Else
                                Return 1
                            End If
                        Else
                            Return 7
                        End If
                    Case MsoAutoShapeType.msoShapeDiamond
                        If connectorType = MsoConnectorType.msoConnectorStraight Then
                            If toShape.Top > fromShape.Top Then
                                Return 3
                            Else
                                Return 1
                            End If
                        Else
                            Return 4
                        End If
                    Case MsoAutoShapeType.msoShapeIsoscelesTriangle
                        If connectorType = MsoConnectorType.msoConnectorStraight Then
                            If toShape.Top > fromShape.Top Then
                                Return 4
                            Else
                                Return 1
                            End If
                        Else
                            Return 6
                        End If
                    Case MsoAutoShapeType.msoShapeFlowchartMerge
                        If connectorType = MsoConnectorType.msoConnectorStraight Then
                            If toShape.Top > fromShape.Top Then
                                Return 3
                            Else
                                Return 1
                            End If
                        Else
                            Return 4
                        End If
                    Case MsoAutoShapeType.msoShapeUpArrow
                        If connectorType = MsoConnectorType.msoConnectorStraight Then
                            If toShape.Top > fromShape.Top Then
                                Return 3
                            Else
                                Return 1
                            End If
                        Else
                            Return 4
                        End If
                    Case MsoAutoShapeType.msoShapeDownArrow
                        If connectorType = MsoConnectorType.msoConnectorStraight Then
                            If toShape.Top > fromShape.Top Then
                                Return 3
                            Else
                                Return 1
                            End If
                        Else
                            Return 4
                        End If
                    Case MsoAutoShapeType.msoShape5pointStar
                        If connectorType = MsoConnectorType.msoConnectorStraight Then
                            If toShape.Top > fromShape.Top Then
                                Return 4
                            Else
                                Return 1
                            End If
                        Else
                            Return 5
                        End If
                    Case Else
                        Return 4
                End Select

            ' For straight connectors this table matches the finish-based one above, value for
            ' value; only the elbow sites differ (oval 3, every other listed type 2) and the
            ' default, which is 2 instead of 4.
            Case "start-to-start", "start-to-finish"
                'based on the type of shape, from which site should connection begin?
                Select Case fromShape.AutoShapeType
                    Case MsoAutoShapeType.msoShapeOval
                        If connectorType = MsoConnectorType.msoConnectorStraight Then
                            If toShape.Top > fromShape.Top Then
                                Return 5
                            Else
                                Return 1
                            End If
                        Else
                            Return 3
                        End If
                    Case MsoAutoShapeType.msoShapeDiamond
                        If connectorType = MsoConnectorType.msoConnectorStraight Then
                            If toShape.Top > fromShape.Top Then
                                Return 3
                            Else
                                Return 1
                            End If
                        Else
                            Return 2
                        End If
                    Case MsoAutoShapeType.msoShapeIsoscelesTriangle
                        If connectorType = MsoConnectorType.msoConnectorStraight Then
                            If toShape.Top > fromShape.Top Then
                                Return 4
                            Else
                                Return 1
                            End If
                        Else
                            Return 2
                        End If
                    Case MsoAutoShapeType.msoShapeFlowchartMerge
                        If connectorType = MsoConnectorType.msoConnectorStraight Then
                            If toShape.Top > fromShape.Top Then
                                Return 3
                            Else
                                Return 1
                            End If
                        Else
                            Return 2
                        End If
                    Case MsoAutoShapeType.msoShapeUpArrow
                        If connectorType = MsoConnectorType.msoConnectorStraight Then
                            If toShape.Top > fromShape.Top Then
                                Return 3
                            Else
                                Return 1
                            End If
                        Else
                            Return 2
                        End If
                    Case MsoAutoShapeType.msoShapeDownArrow
                        If connectorType = MsoConnectorType.msoConnectorStraight Then
                            If toShape.Top > fromShape.Top Then
                                Return 3
                            Else
                                Return 1
                            End If
                        Else
                            Return 2
                        End If
                    Case MsoAutoShapeType.msoShape5pointStar
                        If connectorType = MsoConnectorType.msoConnectorStraight Then
                            If toShape.Top > fromShape.Top Then
                                Return 4
                            Else
                                Return 1
                            End If
                        Else
                            Return 2
                        End If
                    Case Else
                        Return 2
                End Select
        End Select

    End Function

    ''' <summary>
    ''' Mirrors the begin helper for the to shape, with types grouped by the end of the target they
    ''' name: finish-to-start with start-to-start, and finish-to-finish with start-to-finish. The
    ''' group member swap matches the one CreateDependencyLink makes for the end. The fromShape in
    ''' the vertical tests is used as passed, not swapped for a member.
    ''' </summary>
    Private Shared Function GetEndConnectionSite(dependencyType As String, connectorType As MsoConnectorType, fromShape As OPT.Shape, toShape As OPT.Shape) As Integer
        If ShapeUtilities.ShapeIsGroupedShape(toShape) = True Then
            If toShape.Name.ToLower.Contains("w/bar") Then
                'use the bar graphic from the group, i.e., third shape on finish to finish and start to finish, second shape otherwise
                If dependencyType.ToLower = "finish-to-finish" Or dependencyType.ToLower = "start-to-finish" Then
                    toShape = toShape.GroupItems(3)
                Else
                    toShape = toShape.GroupItems(2)
                End If
            Else
                'use the main task shape from the group, i.e., first shape
                toShape = toShape.GroupItems(1)
            End If
        End If

        ' For a straight connector into a lower target, every listed shape type ends at site 1.
        ' For a higher target it ends at the site the begin helper uses for a lower target: oval
        ' 5, triangle and star 4, the others 3. Example: start-to-start into an up arrow ends at
        ' site 2 by elbow, and at site 1 by a straight line from a shape above it.
        Select Case dependencyType.ToLower
            Case "finish-to-start", "start-to-start"
                'based on the type of shape, at which site should connection end?
                Select Case toShape.AutoShapeType
                    Case MsoAutoShapeType.msoShapeOval
                        If connectorType = MsoConnectorType.msoConnectorStraight Then
                            If toShape.Top > fromShape.Top Then
                                Return 1
                            Else
                                Return 5
                            End If
                        Else
                            Return 3
                        End If
                    Case MsoAutoShapeType.msoShapeDiamond
                        If connectorType = MsoConnectorType.msoConnectorStraight Then
                            If toShape.Top > fromShape.Top Then
                                Return 1
                            Else
                                Return 3
                            End If
                        Else
                            Return 2
                        End If
                    Case MsoAutoShapeType.msoShapeIsoscelesTriangle
                        If connectorType = MsoConnectorType.msoConnectorStraight Then
                            If toShape.Top > fromShape.Top Then
                                Return 1
                            Else
                                Return 4
                            End If
                        Else
                            Return 2
                        End If
                    Case MsoAutoShapeType.msoShapeFlowchartMerge
                        If connectorType = MsoConnectorType.msoConnectorStraight Then
                            If toShape.Top > fromShape.Top Then
                                Return 1
                            Else
                                Return 3
                            End If
                        Else
                            Return 2
                        End If
                    Case MsoAutoShapeType.msoShapeUpArrow
                        If connectorType = MsoConnectorType.msoConnectorStraight Then
                            If toShape.Top > fromShape.Top Then
                                Return 1
                            Else
                                Return 3
                            End If
                        Else
                            Return 2
                        End If
                    Case MsoAutoShapeType.msoShapeDownArrow
                        If connectorType = MsoConnectorType.msoConnectorStraight Then
                            If toShape.Top > fromShape.Top Then
                                Return 1
                            Else
                                Return 3
                            End If
                        Else
                            Return 2
                        End If
                    Case MsoAutoShapeType.msoShape5pointStar
                        If connectorType = MsoConnectorType.msoConnectorStraight Then
                            If toShape.Top > fromShape.Top Then
                                Return 1
                            Else
                                Return 4
                            End If
                        Else
                            Return 2
                        End If
                    Case Else
                        Return 2
                End Select

            ' The elbow sites here equal the begin helper's finish-based elbow sites (oval 7,
            ' triangle 6, star 5, the rest 4, default 4), and the elbow sites of the branch above
            ' equal its start-based ones.
            Case "finish-to-finish", "start-to-finish"
                'based on the type of shape, at which site should connection end?
                Select Case toShape.AutoShapeType
                    Case MsoAutoShapeType.msoShapeOval
                        If connectorType = MsoConnectorType.msoConnectorStraight Then
                            If toShape.Top > fromShape.Top Then
                                Return 1
                            Else
                                Return 5
                            End If
                        Else
                            Return 7
                        End If
                    Case MsoAutoShapeType.msoShapeDiamond
                        If connectorType = MsoConnectorType.msoConnectorStraight Then
                            If toShape.Top > fromShape.Top Then
                                Return 1
                            Else
                                Return 3
                            End If
                        Else
                            Return 4
                        End If
                    Case MsoAutoShapeType.msoShapeIsoscelesTriangle
                        If connectorType = MsoConnectorType.msoConnectorStraight Then
                            If toShape.Top > fromShape.Top Then
                                Return 1
                            Else
                                Return 4
                            End If
                        Else
                            Return 6
                        End If
                    Case MsoAutoShapeType.msoShapeFlowchartMerge
                        If connectorType = MsoConnectorType.msoConnectorStraight Then
                            If toShape.Top > fromShape.Top Then
                                Return 1
                            Else
                                Return 3
                            End If
                        Else
                            Return 4
                        End If
                    Case MsoAutoShapeType.msoShapeUpArrow
                        If connectorType = MsoConnectorType.msoConnectorStraight Then
                            If toShape.Top > fromShape.Top Then
                                Return 1
                            Else
                                Return 3
                            End If
                        Else
                            Return 4
                        End If
                    Case MsoAutoShapeType.msoShapeDownArrow
                        If connectorType = MsoConnectorType.msoConnectorStraight Then
                            If toShape.Top > fromShape.Top Then
                                Return 1
                            Else
                                Return 3
                            End If
                        Else
                            Return 4
                        End If
                    Case MsoAutoShapeType.msoShape5pointStar
                        If connectorType = MsoConnectorType.msoConnectorStraight Then
                            If toShape.Top > fromShape.Top Then
                                Return 1
                            Else
                                Return 4
                            End If
                        Else
                            Return 5
                        End If
                    Case Else
                        Return 4
                End Select
        End Select
    End Function

    ''' <summary>
    ''' Reattaches each shape on the slide whose name contains the marker text and whose primary
    ''' type reads "dependency link" in lower case. Reattaching recomputes the connector type and
    ''' both sites, so a link whose tasks have moved can switch between straight and elbow. The loop
    ''' only changes existing shapes and never adds or removes any from the collection it walks.
    ''' </summary>
    Public Shared Sub ReconnectDependencyLines(Pres As OPT.Presentation, SlideID As Integer)
        Dim shp As OPT.Shape
        For Each shp In Pres.Slides.FindBySlideID(SlideID).Shapes
            If shp.Name.ToLower.Contains("brasatec task shape") Then
                If Task.GetTaskShapePrimaryType(shp).ToLower = "dependency link" Then
                    'reconnect the connector to its attached shapes
                    ConnectDependencyLine(Pres, SlideID, shp)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Finds both end tasks by the IDs stored in fields 3 and 4 of the link's name, then repeats
    ''' the creation logic on the existing connector. If either lookup throws, the exception is
    ''' swallowed. If either shape is then Nothing, the connector is left exactly as it was.
    ''' </summary>
    Private Shared Sub ConnectDependencyLine(pres As OPT.Presentation, slideID As Integer, linkShape As OPT.Shape)
        Dim FromShape As OPT.Shape = Nothing
        Dim ToShape As OPT.Shape = Nothing
        Dim ConnType As Microsoft.Office.Core.MsoConnectorType = MsoConnectorType.msoConnectorElbow
        Dim BeginConnSite As Integer = 4
        Dim EndConnSite As Integer = 2

        Try
            'get the from shape object
            FromShape = Task.GetTaskShapeByID(pres, slideID, GetDependencyLinkFromShapeID(linkShape))
            'get the to shape object
            ToShape = Task.GetTaskShapeByID(pres, slideID, GetDependencyLinkToShapeID(linkShape))
        Catch ex As Exception
        End Try

        ' Both ends must resolve; with only one, reattaching would leave one end pointing at its
        ' old shape.
        If FromShape Is Nothing = False And ToShape Is Nothing = False Then
            'set line attributes
            'adjust the from and to shapes if necessary
            If ShapeUtilities.ShapeIsGroupedShape(FromShape) = True Then
                'adjust the from the shape if grouped
                If FromShape.Name.ToLower.Contains("w/bar") Then
                    ' A bar group gives the same members as at creation. The helpers then
                    ' receive the members rather than the groups.
                    If GetDependencyLinkType(linkShape).ToLower = "start-to-start" Or GetDependencyLinkType(linkShape).ToLower = "start-to-finish" Then
                        FromShape = FromShape.GroupItems(2)
                    Else
                        FromShape = FromShape.GroupItems(3)
                    End If
                Else
                    FromShape = FromShape.GroupItems(1)
                End If
            End If

            If ShapeUtilities.ShapeIsGroupedShape(ToShape) = True Then
                If ToShape.Name.ToLower.Contains("w/bar") Then
                    If GetDependencyLinkType(linkShape).ToLower = "finish-to-finish" Or GetDependencyLinkType(linkShape).ToLower = "start-to-finish" Then
                        ToShape = ToShape.GroupItems(3)
                    Else
                        ToShape = ToShape.GroupItems(2)
                    End If
                Else
                    ToShape = ToShape.GroupItems(1)
                End If
            End If

            ' Unlike CreateDependencyLink, the helpers here receive the already chosen group
            ' members rather than the groups, and the type is read again from field 5 of the name
            ' for each call.
            ConnType = GetConnectorType(GetDependencyLinkType(linkShape), FromShape, ToShape)
            BeginConnSite = GetBeginConnectionSite(GetDependencyLinkType(linkShape), ConnType, FromShape, ToShape)
            EndConnSite = GetEndConnectionSite(GetDependencyLinkType(linkShape), ConnType, FromShape, ToShape)

            ' The connector already exists, so its type is changed on ConnectorFormat before its
            ' ends are moved. At creation the type went to AddConnector instead.
            linkShape.ConnectorFormat.Type = ConnType
            linkShape.ConnectorFormat.BeginConnect(FromShape, BeginConnSite)
            linkShape.ConnectorFormat.EndConnect(ToShape, EndConnSite)
        End If

    End Sub

    ''' <summary>
    ''' Splits the name on commas and converts field 1 to Integer by implicit conversion. A name
    ''' with fewer than two fields, or a non-numeric field, throws; the exception is swallowed and
    ''' -1 is returned. Example: a name splitting into the marker, 42, Dependency Link, 7, 9,
    ''' finish-to-start gives 42 here, 7 from the from-ID getter, 9 from the to-ID getter and
    ''' finish-to-start from the type getter.
    ''' </summary>
    Public Shared Function GetDependencyLinkID(LinkShape As OPT.Shape) As Integer
        Dim LinkShapeData() As String
        Dim ShapeID As Integer = -1

        LinkShapeData = Split(LinkShape.Name, ",", , CompareMethod.Binary)
        Try
            ShapeID = LinkShapeData(1)
        Catch ex As Exception
        End Try

        Return ShapeID
    End Function

    ''' <summary>
    ''' Replaces field 1 with NewID as text and rejoins with commas, leaving the other fields as
    ''' they were. With fewer than two fields the index throws before Name is assigned, so the name
    ''' stays unchanged.
    ''' </summary>
    Public Shared Sub UpdateDependencyLinkID(LinkShape As OPT.Shape, NewID As Integer)
        Dim LinkShapeData() As String

        LinkShapeData = Split(LinkShape.Name, ",", , CompareMethod.Binary)
        Try
            LinkShapeData(1) = NewID
            LinkShape.Name = Join(LinkShapeData, ",")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads field 3, the from ID, the same way as GetDependencyLinkID; -1 means the field was
    ''' missing or not numeric.
    ''' </summary>
    Public Shared Function GetDependencyLinkFromShapeID(LinkShape As OPT.Shape) As Integer
        Dim LinkShapeData() As String
        Dim ShapeID As Integer = -1

        LinkShapeData = Split(LinkShape.Name, ",", , CompareMethod.Binary)
        Try
            ShapeID = LinkShapeData(3)
        Catch ex As Exception
        End Try

        Return ShapeID
    End Function

    ''' <summary>
    ''' Rewrites only field 3; a name with fewer than four fields is left unchanged.
    ''' </summary>
    Public Shared Sub UpdateDependencyLinkFromShapeID(LinkShape As OPT.Shape, FromShapeID As Integer)
        Dim LinkShapeData() As String

        LinkShapeData = Split(LinkShape.Name, ",", , CompareMethod.Binary)
        Try
            LinkShapeData(3) = FromShapeID
            LinkShape.Name = Join(LinkShapeData, ",")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads field 4, the to ID; -1 means the field was missing or not numeric.
    ''' </summary>
    Public Shared Function GetDependencyLinkToShapeID(LinkShape As OPT.Shape) As Integer
        Dim LinkShapeData() As String
        Dim ShapeID As Integer = -1

        LinkShapeData = Split(LinkShape.Name, ",", , CompareMethod.Binary)
        Try
            ShapeID = LinkShapeData(4)
        Catch ex As Exception
        End Try

        Return ShapeID
    End Function

    ''' <summary>
    ''' Rewrites only field 4; a name with fewer than five fields is left unchanged.
    ''' </summary>
    Public Shared Sub UpdateDependencyLinkToShapeID(LinkShape As OPT.Shape, ToShapeID As Integer)
        Dim LinkShapeData() As String

        LinkShapeData = Split(LinkShape.Name, ",", , CompareMethod.Binary)
        Try
            LinkShapeData(4) = ToShapeID
            LinkShape.Name = Join(LinkShapeData, ",")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns an empty string when the name has fewer than six fields. That string matches none of
    ''' the four type names, so GetConnectorType keeps the elbow for it.
    ''' </summary>
    Public Shared Function GetDependencyLinkType(LinkShape As OPT.Shape) As String
        Dim LinkShapeData() As String
        Dim DepType As String = ""

        LinkShapeData = Split(LinkShape.Name, ",", , CompareMethod.Binary)
        Try
            DepType = LinkShapeData(5)
        Catch ex As Exception
        End Try

        Return DepType
    End Function

    ''' <summary>
    ''' Rewrites only field 5; the new type must hold no comma, or the next split of the name yields
    ''' an extra field.
    ''' </summary>
    Public Shared Sub UpdateDependencyLinkType(LinkShape As OPT.Shape, NewDependencyType As String)
        Dim LinkShapeData() As String

        LinkShapeData = Split(LinkShape.Name, ",", , CompareMethod.Binary)
        Try
            LinkShapeData(5) = NewDependencyType
            LinkShape.Name = Join(LinkShapeData, ",")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Deletes only the first link on the slide whose stored from and to IDs both match, then
    ''' leaves at once. Leaving also ends the For Each right after the collection it walks has
    ''' changed. A pair with no matching link deletes nothing.
    ''' </summary>
    Public Shared Sub DeleteLink(Pres As OPT.Presentation, SlideID As Integer, FromShapeID As Integer, ToShapeID As Integer)
        Dim shpLink As OPT.Shape

        For Each shpLink In Pres.Slides.FindBySlideID(SlideID).Shapes
            If shpLink.Name.ToLower.Contains("brasatec task shape") Then
                If Task.GetTaskShapeType(shpLink).ToLower = "dependency link" Then
                    If GetDependencyLinkFromShapeID(shpLink) = FromShapeID And GetDependencyLinkToShapeID(shpLink) = ToShapeID Then
                        shpLink.Delete()
                        Exit Sub
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removes every link with one ShapeRange.Delete call rather than deleting inside a walk over
    ''' the slide's shapes. When the slide has no links the range is Nothing and nothing is deleted;
    ''' otherwise the COM reference to the range is released after the delete.
    ''' </summary>
    Public Shared Sub DeleteAllLinks(Pres As OPT.Presentation, SlideID As Integer)
        Dim LinkRange As OPT.ShapeRange

        LinkRange = GetDependencyLinkRange(Pres, SlideID)
        If LinkRange Is Nothing = False Then
            LinkRange.Delete()
            ReleaseComObject(LinkRange)
        End If
    End Sub

    ''' <summary>
    ''' Collects the names of matching links into an array grown by one slot per match with ReDim
    ''' Preserve. Example: three links give Count 3 and indices 0 to 2. Shapes.Range then takes the
    ''' array of names. LinkShapes stays Nothing when nothing matched, so the function returns
    ''' Nothing and its caller knows there is nothing to delete.
    ''' </summary>
    Private Shared Function GetDependencyLinkRange(pres As OPT.Presentation, slideID As Integer) As OPT.ShapeRange
        Dim LinkShapes() As String = Nothing
        Dim Links As OPT.ShapeRange = Nothing
        Dim shpLink As OPT.Shape
        Dim Count As Integer = 0

        For Each shpLink In pres.Slides.FindBySlideID(slideID).Shapes
            If shpLink.Name.ToLower.Contains("brasatec task shape") Then
                If Task.GetTaskShapeType(shpLink).ToLower = "dependency link" Then
                    'this shape is a dependency link, add shape name to collection
                    ReDim Preserve LinkShapes(Count)
                    LinkShapes(Count) = shpLink.Name
                    Count += 1
                End If
            End If
        Next

        If LinkShapes Is Nothing = False Then
            'assemble collection of link shapes as a shape range
            Links = pres.Slides.FindBySlideID(slideID).Shapes.Range(LinkShapes)
        End If

        Return Links
    End Function

    ''' <summary>
    ''' Works only on the shapes passed in, not the whole slide. The primary type is compared with
    ''' "Dependency Link" exactly, so case matters here. For each link it first sets field 1 to the
    ''' live Id, then resets fields 3 and 4 from the shapes the connector is attached to. An empty
    ''' array does nothing.
    ''' </summary>
    Public Shared Sub ReIDDependencyLinks(taskShps() As OPT.Shape)
        Dim dependencyShps As IEnumerable(Of OPT.Shape)
        If taskShps.Count > 0 Then
            'get the collection of dependency link shapes
            dependencyShps = taskShps.Where(Function(shp) Task.GetTaskShapePrimaryType(shp) = "Dependency Link")
            For Each dependencyLink In dependencyShps
                'Check if the shape.Id matches the ID stored in the name. If not, then
                'update the stored dependency link ID to the current shape.Id.
                If GetDependencyLinkID(dependencyLink) <> dependencyLink.Id Then
                    UpdateDependencyLinkID(dependencyLink, dependencyLink.Id)
                End If
                'make sure the connector begins and ends at the correct shapes.
                'If the assigned tasks of the shape has been removed (e.g., after deleting a task), then
                'the shape will have been deleted and an UnauthorizedAccessException thrown
                UpdateDependencyLinkToAndFromShapeIDs(dependencyLink)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Compares each stored end ID with Task.GetTaskShapeID of the shape that connector end is
    ''' attached to, and rewrites only a field that differs, so a link that is already consistent
    ''' keeps its name. Only UnauthorizedAccessException is caught here, and it leads to the link
    ''' being deleted and its COM reference released; any other exception reaches
    ''' ReIDDependencyLinks and its caller.
    ''' </summary>
    Private Shared Sub UpdateDependencyLinkToAndFromShapeIDs(dependencyShp As OPT.Shape)
        Try
            'make sure the connector begins and ends at the correct shapes. 
            If Task.GetTaskShapeID(dependencyShp.ConnectorFormat.BeginConnectedShape) <> GetDependencyLinkFromShapeID(dependencyShp) Then
                UpdateDependencyLinkFromShapeID(dependencyShp, Task.GetTaskShapeID(dependencyShp.ConnectorFormat.BeginConnectedShape))
            End If
            If Task.GetTaskShapeID(dependencyShp.ConnectorFormat.EndConnectedShape) <> GetDependencyLinkToShapeID(dependencyShp) Then
                UpdateDependencyLinkToShapeID(dependencyShp, Task.GetTaskShapeID(dependencyShp.ConnectorFormat.EndConnectedShape))
            End If
        Catch ex As UnauthorizedAccessException
            'an attached shape has not been found, thus the shape has been deleted, leaving the dependency link
            'one of its ends lacks a shape to be linked to, which leaves the connector
            'in an unmanageable state, so the dependency link shape is deleted
            dependencyShp.Delete()
            ReleaseComObject(dependencyShp)
        End Try

    End Sub
End Class
