' Stand-in for Autodesk's AutoCAD .NET API, as Civil 3D hosts it: only the members that the
' plug-in calls, over a drawing held in memory. See README.md.

Namespace Autodesk.AutoCAD.ApplicationServices

    Public Class Document
        Public ReadOnly Property Database As Database
        Public ReadOnly Property Editor As EditorInput.Editor
        Public ReadOnly Property TransactionManager As TransactionManager

        Friend Sub New(db As Database)
            Database = db
            Editor = New EditorInput.Editor(db)
            TransactionManager = New TransactionManager(db)
        End Sub

        Public Function LockDocument() As DocumentLock
            Return New DocumentLock(Me)
        End Function
    End Class

    Public Class DocumentLock
        Implements IDisposable
        Private ReadOnly Owner As Document

        Friend Sub New(owner As Document)
            Me.Owner = owner
            Threading.Monitor.Enter(owner)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Threading.Monitor.Exit(Owner)
        End Sub
    End Class

    Public Class DocumentCollection
        Public Property MdiActiveDocument As Document
    End Class

End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices.Core

    Public NotInheritable Class Application
        Public Shared ReadOnly Property DocumentManager As New DocumentCollection
    End Class

End Namespace

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Structure ObjectId
        Friend Handle As Long

        Public Shared Operator =(a As ObjectId, b As ObjectId) As Boolean
            Return a.Handle = b.Handle
        End Operator

        Public Shared Operator <>(a As ObjectId, b As ObjectId) As Boolean
            Return a.Handle <> b.Handle
        End Operator
    End Structure

    Public Class ObjectIdCollection
        Inherits List(Of ObjectId)
    End Class

    Public Enum OpenMode
        ForRead
        ForWrite
    End Enum

    ''' <summary>The drawing: its objects by handle, in the order they were made.</summary>
    Public Class Database
        Friend ReadOnly Objects As New SortedDictionary(Of Long, DBObject)
        Private LastHandle As Long
        Public ReadOnly Property BlockTableId As ObjectId

        Public Sub New()
            Dim table As New BlockTable
            BlockTableId = Add(table)
            table.Records(BlockTableRecord.ModelSpace) = Add(New BlockTableRecord)
        End Sub

        Friend Function Add(obj As DBObject) As ObjectId
            LastHandle += 1
            obj.ObjectId = New ObjectId With {.Handle = LastHandle}
            obj.Database = Me
            Objects.Add(obj.ObjectId.Handle, obj)
            Return obj.ObjectId
        End Function
    End Class

    Public Class DBObject
        Friend Database As Database
        Public Property ObjectId As ObjectId

        Public Overridable Sub [Erase]()
            ' In this stub, erasing removes the object from the drawing outright, so a later
            ' GetObject on its id throws KeyNotFoundException. AutoCAD only marks the object as
            ' erased and keeps it in the database, where it can still be opened with the
            ' openErased overload.
            Database.Objects.Remove(ObjectId.Handle)
        End Sub
    End Class

    Public Class TransactionManager
        Private ReadOnly Database As Database

        Friend Sub New(db As Database)
            Database = db
        End Sub

        Public Function StartTransaction() As Transaction
            Return New Transaction(Database)
        End Function
    End Class

    ''' <summary>Never committed here: disposing it takes the objects it made out of the drawing.</summary>
    Public Class Transaction
        Implements IDisposable
        Private ReadOnly Database As Database
        Private ReadOnly Created As New List(Of DBObject)

        Friend Sub New(db As Database)
            Database = db
        End Sub

        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            ' This stub ignores the open mode, so an object opened ForRead can be changed freely.
            ' AutoCAD throws when an object opened for read is modified.
            Return Database.Objects(id.Handle)
        End Function

        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            If add Then Created.Add(obj)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            For Each obj In Created
                If Database.Objects.ContainsKey(obj.ObjectId.Handle) Then obj.Erase()
            Next
        End Sub
    End Class

    Public Class BlockTable
        Inherits DBObject
        Friend ReadOnly Records As New Dictionary(Of String, ObjectId)

        Default Public ReadOnly Property Item(name As String) As ObjectId
            Get
                Return Records(name)
            End Get
        End Property
    End Class

    Public Class BlockTableRecord
        Inherits DBObject
        Public Const ModelSpace As String = "*Model_Space"

        Public Function AppendEntity(entity As DBObject) As ObjectId
            Dim id = Database.Add(entity)
            If TypeOf entity Is Polyline3d Then
                For Each vertex In DirectCast(entity, Polyline3d).Vertices
                    Database.Add(vertex)
                Next
            End If
            Return id
        End Function
    End Class

    Public Class PolylineVertex3d
        Inherits DBObject
        Public ReadOnly Property Position As Geometry.Point3d

        Friend Sub New(position As Geometry.Point3d)
            Me.Position = position
        End Sub
    End Class

    ''' <summary>A 3D polyline; For Each gives the ids of its vertices once it is in the drawing.</summary>
    Public Class Polyline3d
        Inherits DBObject
        Implements IEnumerable
        Friend ReadOnly Vertices As New List(Of PolylineVertex3d)

        Friend Sub New(points As IEnumerable(Of Geometry.Point3d))
            Vertices.AddRange(points.Select(Function(p) New PolylineVertex3d(p)))
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Vertices.Select(Function(v) v.ObjectId).GetEnumerator()
        End Function

        Public Overrides Sub [Erase]()
            Vertices.ForEach(Sub(v) v.Erase())
            MyBase.Erase()
        End Sub
    End Class

    Public Class Polyline
        Inherits DBObject
        Private ReadOnly Points As List(Of Geometry.Point2d)

        Friend Sub New(points As IEnumerable(Of Geometry.Point2d))
            Me.Points = points.ToList()
        End Sub

        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return Points.Count
            End Get
        End Property

        Public Function GetPoint2dAt(index As Integer) As Geometry.Point2d
            Return Points(index)
        End Function
    End Class

End Namespace

Namespace Autodesk.AutoCAD.Geometry

    Public Structure Point2d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double

        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub
    End Structure

    Public Structure Point3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub
    End Structure

End Namespace

Namespace Autodesk.AutoCAD.EditorInput

    Public Enum PromptStatus
        OK
        [Error]
    End Enum

    Public Class SelectedObject
        Public ReadOnly Property ObjectId As ObjectId

        Friend Sub New(id As ObjectId)
            ObjectId = id
        End Sub
    End Class

    Public Class SelectionSet
        Inherits List(Of SelectedObject)
    End Class

    Public Class PromptSelectionResult
        Public Property Status As PromptStatus
        Public Property Value As SelectionSet
    End Class

    ''' <summary>The command line: standard input and output.</summary>
    Public Class Editor
        Private ReadOnly Database As Database

        Friend Sub New(db As Database)
            Database = db
        End Sub

        ''' <summary>Reads object names, one a line, until an empty line; each selects the drawing's object of that name.</summary>
        Public Function GetSelection() As PromptSelectionResult
            Dim selection As New SelectionSet
            Console.WriteLine("Select objects:")
            Dim line = Console.ReadLine()
            Do While Not String.IsNullOrEmpty(line)
                Dim name = line.Trim()
                Dim found = Database.Objects.Values.FirstOrDefault(
                    Function(o) name = If(TypeOf o Is Site, DirectCast(o, Site).Name, TryCast(o, FeatureLine)?.Name))
                If found Is Nothing Then
                    Console.WriteLine("No object named " & name & ".")
                Else
                    selection.Add(New SelectedObject(found.ObjectId))
                End If
                line = Console.ReadLine()
            Loop
            Return New PromptSelectionResult With {
                .Status = If(selection.Count > 0, PromptStatus.OK, PromptStatus.Error), .Value = selection}
        End Function
    End Class

End Namespace

Namespace Autodesk.AutoCAD.Runtime

    <AttributeUsage(AttributeTargets.Method)>
    Public Class CommandMethodAttribute
        Inherits Attribute
        Public ReadOnly Property GlobalName As String

        Public Sub New(globalName As String)
            Me.GlobalName = globalName
        End Sub
    End Class

End Namespace

Namespace Autodesk.AutoCAD.Windows

    ''' <summary>A plain window that holds the palette's control.</summary>
    Public Class PaletteSet
        Inherits Form

        Public Sub New(name As String)
            Text = name
        End Sub

        Public Sub Add(name As String, control As Control)
            ClientSize = control.Size
            Controls.Add(control)
        End Sub
    End Class

End Namespace
