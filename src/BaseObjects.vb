Public Module BaseObjects

    Public AcadDoc As Document
    Public CivilDoc As CivilDocument

    ''' <summary>
    ''' Takes the active drawing and its Civil document; False when either is missing.
    ''' </summary>
    Public Function GetBaseObjects() As Boolean
        AcadDoc = Core.Application.DocumentManager.MdiActiveDocument
        CivilDoc = CivilApplication.ActiveDocument
        Return AcadDoc IsNot Nothing AndAlso CivilDoc IsNot Nothing
    End Function

End Module
