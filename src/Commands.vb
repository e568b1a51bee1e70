''' <summary>
''' Registers the FeaturLineReport command, which shows a new palette window holding a fresh report
''' control on each run.
''' </summary>
Public Class Commands

    ''' <summary>Opens the Feature Line Report palette.</summary>
    <CommandMethod("FeaturLineReport")>
    Public Sub ShowFeaturLineReport()
        Dim ps As New PaletteSet("Feature Line Report")
        ps.Add("Feature Line Report", New UC_FeaturLineReport())
        ps.Visible = True
    End Sub

End Class
