''' <summary>
''' Each test opens a drawing in the stand-in host and runs the plug-in's command on it, as Civil 3D
''' does, then works the palette that the command shows.
''' </summary>
Public Class PaletteTests
    Implements IDisposable

    Private Const Drawing As String = "Loose: 5,6,7 8,9,10
North
  Curb: 1234.56789,2000.1234,101.5 1250,2010.98765,102.0004
  Swale: 12.34567,7.5 20,8
South
  Toe: 1,2,3 4,5,6
"
    Private ReadOnly Palette As Form

    Public Sub New()
        Dim file = IO.Path.GetTempFileName()
        IO.File.WriteAllText(file, Drawing)
        Host.Open(file)
        Host.RunCommand(GetType(UC_FeaturLineReport).Assembly.Location, "FeaturLineReport")
        Palette = Application.OpenForms.OfType(Of Autodesk.AutoCAD.Windows.PaletteSet)().Single()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Palette.Close()
    End Sub

    Private Function Find(Of T As Control)(name As String) As T
        Return DirectCast(Palette.Controls.Find(name, True).Single(), T)
    End Function

    <Fact>
    Public Sub CommandOpensPaletteListingTheDrawingsSites()
        Assert.True(Palette.Visible)
        Assert.Equal({"North", "South"}, Find(Of ComboBox)("Cbo_Site").Items.Cast(Of String)())
    End Sub

End Class
