' Stand-in for Autodesk's Civil 3D .NET API: only the members that the plug-in calls, over the
' drawing that the stand-in host loaded. See README.md.

Namespace Autodesk.Civil.ApplicationServices

    Public Class CivilApplication
        ''' <summary>The Civil document of the active drawing, or Nothing when none is open.</summary>
        Public Shared ReadOnly Property ActiveDocument As CivilDocument
            Get
                Dim doc = Core.Application.DocumentManager.MdiActiveDocument
                Return If(doc Is Nothing, Nothing, New CivilDocument(doc.Database))
            End Get
        End Property
    End Class

    Public Class CivilDocument
        Private ReadOnly Database As Database

        Friend Sub New(db As Database)
            Database = db
        End Sub

        ''' <summary>The drawing's sites, in the order they were made.</summary>
        Public Function GetSiteIds() As ObjectIdCollection
            Dim ids As New ObjectIdCollection
            ids.AddRange(Database.Objects.Values.OfType(Of Site).Select(Function(s) s.ObjectId))
            Return ids
        End Function
    End Class

End Namespace

Namespace Autodesk.Civil.DatabaseServices

    Public Class Site
        Inherits DBObject
        Public Property Name As String
        Friend ReadOnly FeatureLineIds As New ObjectIdCollection

        Public Function GetFeatureLineIds() As ObjectIdCollection
            Dim ids As New ObjectIdCollection
            ids.AddRange(FeatureLineIds)
            Return ids
        End Function
    End Class

    Public Class FeatureLine
        Inherits DBObject
        Public Property Name As String
        ''' <summary>Each vertex as x, y and, where it has one, z.</summary>
        Friend ReadOnly Points As New List(Of Double())

        ''' <summary>A new 3D polyline through the vertices when they all have Z, else a new 2D polyline.</summary>
        Public ReadOnly Property BaseCurve As DBObject
            Get
                If Points.All(Function(p) p.Length = 3) Then
                    Return New Polyline3d(Points.Select(Function(p) New AutoCAD.Geometry.Point3d(p(0), p(1), p(2))))
                End If
                Return New Polyline(Points.Select(Function(p) New AutoCAD.Geometry.Point2d(p(0), p(1))))
            End Get
        End Property
    End Class

End Namespace
