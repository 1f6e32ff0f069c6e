' Stand-in for the CAD host's API assemblies, not the host itself: an application with one part
' open, its planes, its sketches with their points, lines and splines, menus and user preference
' toggles, all kept in memory. It holds only the types and members that RalleNia names, and a
' constructor to make the application. Values are in metres, as the add-in passes them.
Imports SolidWorks.Interop.swconst

Namespace SolidWorks.Interop.swconst
    Public Enum swDocumentTypes_e
        swDocNONE = 0
        swDocPART = 1
    End Enum

    Public Enum swUserPreferenceToggle_e
        swSketchAutoRelations
    End Enum
End Namespace

Namespace SolidWorks.Interop.swpublished
    ''' <summary>What the host calls on each add-in it loads.</summary>
    Public Interface SwAddin
        Function ConnectToSW(ByVal ThisSW As Object, ByVal Cookie As Integer) As Boolean
        Function DisconnectFromSW() As Boolean
    End Interface
End Namespace

Namespace SolidWorksTools
    <AttributeUsage(AttributeTargets.Class)>
    Public Class SwAddinAttribute
        Inherits Attribute
        Public Property Description As String
        Public Property Title As String
        Public Property LoadAtStartup As Boolean
    End Class
End Namespace

Namespace SolidWorks.Interop.sldworks
    Public Class SldWorks
        Private ReadOnly revision As String
        Private ReadOnly toggles As New Dictionary(Of swUserPreferenceToggle_e, Boolean) From {{swUserPreferenceToggle_e.swSketchAutoRelations, True}}
        ''' <summary>Each entry: document type, item, parent menu, callback.</summary>
        Friend ReadOnly Menus As New List(Of Tuple(Of Integer, String, String, String))
        Private callbacks As Object

        ''' <summary>Starts the application at the given revision ("32.1.0") with a new part open.</summary>
        Public Sub New(ByVal revision As String)
            Me.revision = revision
            ActiveDoc = New ModelDoc2()
        End Sub

        Public ReadOnly Property RevisionNumber As String
            Get
                Return revision
            End Get
        End Property

        Public ReadOnly Property ActiveDoc As Object
        Public Property UserControl As Boolean

        Public Function SetAddinCallbackInfo(ByVal ModuleHandle As Long, ByVal AddinCallbacks As Object, ByVal Cookie As Integer) As Boolean
            callbacks = AddinCallbacks
            Return True
        End Function

        ''' <summary>
        ''' MenuItem is "item@menu"; an empty item makes the menu itself. Position -1 appends, any
        ''' other puts the item at that place among the menu's items.
        ''' </summary>
        Public Function AddMenuItem3(ByVal DocumentType As Integer, ByVal Cookie As Integer, ByVal MenuItem As String, ByVal Position As Integer, ByVal MenuCallback As String, ByVal MenuEnableMethod As String, ByVal HintString As String, ByVal BitmapFileName As String) As Integer
            Dim parts() As String = MenuItem.Split("@"c)
            Dim entry = Tuple.Create(DocumentType, parts(0), parts(1), MenuCallback)
            Dim siblings = Menus.FindAll(Function(m) m.Item1 = DocumentType AndAlso m.Item3 = parts(1))
            If Position < 0 OrElse Position >= siblings.Count Then
                Menus.Add(entry)
            Else
                Menus.Insert(Menus.IndexOf(siblings(Position)), entry)
            End If
            Return Menus.Count
        End Function

        Public Function RemoveMenu(ByVal DocType As Integer, ByVal MenuItemString As String, ByVal CallbackFcnAndModule As String) As Boolean
            Dim parts() As String = MenuItemString.Split("@"c)
            Return Menus.RemoveAll(Function(m) m.Item1 = DocType AndAlso m.Item2 = parts(0) AndAlso m.Item3 = parts(1)) > 0
        End Function

        Public Function Frame() As Frame
            Return New Frame(Me)
        End Function

        Public Function GetProcessID() As Integer
            Return Process.GetCurrentProcess().Id
        End Function

        Public Function GetUserPreferenceToggle(ByVal UserPreferenceValue As swUserPreferenceToggle_e) As Boolean
            Return toggles(UserPreferenceValue)
        End Function

        Public Sub SetUserPreferenceToggle(ByVal UserPreferenceValue As swUserPreferenceToggle_e, ByVal OnFlag As Boolean)
            toggles(UserPreferenceValue) = OnFlag
        End Sub
    End Class

    Public Class Frame
        Private ReadOnly app As SldWorks

        Friend Sub New(ByVal app As SldWorks)
            Me.app = app
        End Sub

        ''' <summary>The names of the items (not the menu's own entry) under a menu, in order.</summary>
        Public Function GetSubMenus(ByVal DocumentType As Integer, ByVal MenuName As String) As Object
            Return app.Menus.Where(Function(m) m.Item1 = DocumentType AndAlso m.Item3 = MenuName AndAlso m.Item2 <> "").Select(Function(m) m.Item2).ToArray()
        End Function

        Public Function GetSubMenuCount(ByVal DocumentType As Integer, ByVal MenuName As String) As Integer
            Return GetSubMenus(DocumentType, MenuName).Length
        End Function
    End Class

    Public Class ModelDoc2
        Friend ReadOnly Planes() As String = {"正面", "平面", "右側面"}
        Friend SelectedPlane As String
        Friend OpenSketch As Sketch
        ''' <summary>Every sketch made in this part, oldest first.</summary>
        Public ReadOnly Sketches As New List(Of Sketch)

        Public Sub New()
            Extension = New ModelDocExtension(Me)
            SketchManager = New SketchManager(Me)
        End Sub

        Public ReadOnly Property Extension As ModelDocExtension
        Public ReadOnly Property SketchManager As SketchManager

        ''' <summary>The document type, as the host's API names it; this one is always a part.</summary>
        Public Shadows Function [GetType]() As Integer
            Return swDocumentTypes_e.swDocPART
        End Function

        Public Function GetActiveSketch2() As Object
            Return OpenSketch
        End Function

        Public Sub SketchAddConstraints(ByVal IdStr As String)
            If OpenSketch IsNot Nothing Then OpenSketch.Relations.Add(IdStr)
        End Sub

        Public Sub SketchConstraintsDelAll()
            If OpenSketch IsNot Nothing Then OpenSketch.Relations.Clear()
        End Sub

        ''' <summary>Opens the last sketch made for editing again.</summary>
        Public Sub EditSketch()
            If Sketches.Count > 0 Then OpenSketch = Sketches(Sketches.Count - 1)
        End Sub

        Public Function ClearSelection2(ByVal All As Boolean) As Boolean
            SelectedPlane = Nothing
            Return True
        End Function

        Public Sub ClearSelection()
            SelectedPlane = Nothing
        End Sub

        ''' <summary>There is no view to fit here.</summary>
        Public Sub ViewZoomtofit2()
        End Sub
    End Class

    Public Class ModelDocExtension
        Private ReadOnly model As ModelDoc2

        Friend Sub New(ByVal model As ModelDoc2)
            Me.model = model
        End Sub

        ''' <summary>Selects a plane by its name; anything else is not found.</summary>
        Public Function SelectByID2(ByVal Name As String, ByVal Type As String, ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal Append As Boolean, ByVal Mark As Integer, ByVal Callout As Object, ByVal SelectOption As Integer) As Boolean
            If Type <> "PLANE" OrElse Not model.Planes.Contains(Name) Then Return False
            model.SelectedPlane = Name
            Return True
        End Function
    End Class

    Public Class SketchManager
        Private ReadOnly model As ModelDoc2

        Friend Sub New(ByVal model As ModelDoc2)
            Me.model = model
        End Sub

        Public ReadOnly Property ActiveSketch As Sketch
            Get
                Return model.OpenSketch
            End Get
        End Property

        ''' <summary>Closes the open sketch, or opens a new 2D sketch on the selected plane.</summary>
        Public Sub InsertSketch(ByVal UpdateEditRebuild As Boolean)
            If model.OpenSketch IsNot Nothing Then
                model.OpenSketch = Nothing
            ElseIf model.SelectedPlane IsNot Nothing Then
                Open(New Sketch(model.SelectedPlane))
            End If
        End Sub

        ''' <summary>Closes the open sketch, or opens a new 3D sketch.</summary>
        Public Sub Insert3DSketch(ByVal UpdateEditRebuild As Boolean)
            If model.OpenSketch IsNot Nothing Then
                model.OpenSketch = Nothing
            Else
                Open(New Sketch(Nothing))
            End If
        End Sub

        Private Sub Open(ByVal sketch As Sketch)
            model.Sketches.Add(sketch)
            model.OpenSketch = sketch
            model.SelectedPlane = Nothing
        End Sub

        Public Function CreatePoint(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As SketchPoint
            If model.OpenSketch Is Nothing Then Return Nothing
            Dim point = model.OpenSketch.NewPoint(X, Y, Z)
            model.OpenSketch.Points.Add(point)
            Return point
        End Function

        Public Function CreateLine(ByVal X1 As Double, ByVal Y1 As Double, ByVal Z1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Z2 As Double) As SketchLine
            If model.OpenSketch Is Nothing Then Return Nothing
            Dim line As New SketchLine(model.OpenSketch.NewPoint(X1, Y1, Z1), model.OpenSketch.NewPoint(X2, Y2, Z2))
            model.OpenSketch.Segments.Add(line)
            Return line
        End Function

        ''' <summary>PointData holds X, Y, Z for each point the spline passes through; it needs two.</summary>
        Public Function CreateSpline(ByVal PointData As Object) As SketchSpline
            Dim values() As Double = CType(PointData, Double())
            If model.OpenSketch Is Nothing OrElse values.Length < 6 Then Return Nothing
            Dim points As New List(Of SketchPoint)
            For i As Integer = 0 To values.Length - 3 Step 3
                points.Add(model.OpenSketch.NewPoint(values(i), values(i + 1), values(i + 2)))
            Next
            Dim spline As New SketchSpline(points)
            model.OpenSketch.Segments.Add(spline)
            Return spline
        End Function
    End Class

    Public Class Sketch
        ''' <summary>The plane a 2D sketch lies on; Nothing for a 3D sketch.</summary>
        Public ReadOnly Plane As String
        Friend ReadOnly Points As New List(Of SketchPoint)
        ''' <summary>The lines and splines, in the order they were made.</summary>
        Public ReadOnly Segments As New List(Of Object)
        Friend ReadOnly Relations As New List(Of String)

        Friend Sub New(ByVal plane As String)
            Me.Plane = plane
        End Sub

        ''' <summary>A point of this sketch; one in a 2D sketch lies on its plane, at Z = 0.</summary>
        Friend Function NewPoint(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As SketchPoint
            Return New SketchPoint With {.X = X, .Y = Y, .Z = If(Plane Is Nothing, Z, 0)}
        End Function

        ''' <summary>The sketch's own points, not the ends of its lines and splines.</summary>
        Public Function GetSketchPoints2() As Object
            Return Points.ToArray()
        End Function
    End Class

    Public Class SketchPoint
        Public Property X As Double
        Public Property Y As Double
        Public Property Z As Double
    End Class

    Public Class SketchLine
        Public ReadOnly StartPoint, EndPoint As SketchPoint

        Friend Sub New(ByVal startPoint As SketchPoint, ByVal endPoint As SketchPoint)
            Me.StartPoint = startPoint
            Me.EndPoint = endPoint
        End Sub
    End Class

    Public Class SketchSpline
        ''' <summary>The points the spline passes through, in order.</summary>
        Public ReadOnly Points As List(Of SketchPoint)

        Friend Sub New(ByVal points As List(Of SketchPoint))
            Me.Points = points
        End Sub
    End Class

    ''' <summary>Named by the add-in's declarations only; nothing is kept here.</summary>
    Public Class ModelWindow
    End Class

    Public Class SketchRelationManager
    End Class

    Public Class SketchRelation
    End Class
End Namespace
