''' <summary>
''' Each test opens a drawing in the stand-in host and runs the plug-in's command on it, as Civil 3D
''' does, then works the palette that the command shows.
''' </summary>
Public Class PaletteTests
    Implements IDisposable

    ''' <summary>
    ''' Loose comes before any site line, so the host gives it no site. Curb and Toe have X, Y and Z
    ''' on every vertex. Swale has only X and Y.
    ''' </summary>
    Private Const Drawing As String = "Loose: 5,6,7 8,9,10
North
  Curb: 1234.56789,2000.1234,101.5 1250,2010.98765,102.0004
  Swale: 12.34567,7.5 20,8
South
  Toe: 1,2,3 4,5,6
"
    Private ReadOnly Palette As Form

    ''' <summary>
    ''' The constructor runs once per test, so each test gets a freshly loaded drawing and a new
    ''' palette. Single throws unless exactly one PaletteSet is open, so the palette from the
    ''' previous test must already be closed.
    ''' </summary>
    Public Sub New()
        Dim file = IO.Path.GetTempFileName()
        IO.File.WriteAllText(file, Drawing)
        Host.Open(file)
        Host.RunCommand(GetType(UC_FeaturLineReport).Assembly.Location, "FeaturLineReport")
        Palette = Application.OpenForms.OfType(Of Autodesk.AutoCAD.Windows.PaletteSet)().Single()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing the palette here keeps the next test's constructor from finding two PaletteSet
        ' windows.
        Palette.Close()
    End Sub

    Private Function Find(Of T As Control)(name As String) As T
        ' Find searches nested controls too, and Single throws when the name matches none or
        ' several, so a renamed control fails here.
        Return DirectCast(Palette.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>The list's items as "text [x]" when checked, "text [ ]" when not.</summary>
    Private Function Items() As String()
        ' Item text has the form "feature line,site", for example "Curb,North", or "Loose," for a
        ' line with no site.
        Return Find(Of ListView)("LSV_FL").Items.Cast(Of ListViewItem)().Select(
            Function(i) i.Text & If(i.Checked, " [x]", " [ ]")).ToArray()
    End Function

    Private Sub ChooseSite(name As String)
        ' The combo holds plain strings, so assigning the name selects the matching entry. The
        ' tests rely on this selection to refill the list.
        Find(Of ComboBox)("Cbo_Site").SelectedItem = name
    End Sub

    ''' <summary>Answers Select objects: with the typed names and an empty line.</summary>
    Private Sub Pick(ParamArray typed As String())
        ' The stub Editor reads names until an empty line. The first trailing vbLf ends the last
        ' name and the second supplies the empty line. With no names given, the first line read is
        ' already empty.
        Console.SetIn(New IO.StringReader(String.Join(vbLf, typed) & vbLf & vbLf))
        Find(Of Button)("BTN_PickSFL").PerformClick()
    End Sub

    ''' <summary>Clicks the button and hands each window that the click opens to answer.</summary>
    Private Sub Click(button As String, answer As Action(Of Form))
        ' Windows already handed to answer are remembered, so a later tick does not pass the same
        ' window again while it is still closing.
        Dim answered As New List(Of Form)
        ' A modal dialog opened by the click runs its own message loop, which keeps this timer
        ' ticking while PerformClick is blocked. When the click opens nothing, the timer never
        ' ticks and is disposed once the click returns.
        Using timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick,
                Sub()
                    ' The palette itself is excluded, so only windows opened by the click are
                    ' answered.
                    For Each window In Application.OpenForms.Cast(Of Form)().Except({Palette}).Except(answered).ToList()
                        answered.Add(window)
                        answer(window)
                    Next
                End Sub
            timer.Start()
            Find(Of Button)(button).PerformClick()
        End Using
    End Sub

    ''' <summary>Clicks the button, closing each message box it shows; returns their texts.</summary>
    Private Function ClickReadingMessages(button As String) As List(Of String)
        Dim texts As New List(Of String)
        Click(button,
              Sub(box)
                  ' Mono's message box draws its text itself and keeps it in this field.
                  texts.Add(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
                  box.Close()
              End Sub)
        ' The texts come back in the order the boxes appeared.
        Return texts
    End Function

    <Fact>
    Public Sub CommandOpensPaletteListingTheDrawingsSites()
        Assert.True(Palette.Visible)
        ' Only sites appear in the combo, in drawing order. Loose has no site, so it adds no
        ' entry.
        Assert.Equal({"North", "South"}, Find(Of ComboBox)("Cbo_Site").Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub ChoosingASiteListsItsFeatureLinesWithCheckBoxes()
        ChooseSite("North")
        Assert.True(Find(Of ListView)("LSV_FL").CheckBoxes)
        Assert.Equal({"Curb,North [ ]", "Swale,North [ ]"}, Items())
        ' Choosing another site replaces the list rather than adding to it.
        ChooseSite("South")
        Assert.Equal({"Toe,South [ ]"}, Items())
    End Sub

    <Fact>
    Public Sub SelectAllChecksEveryItemAndSelectNoneUnchecksThem()
        ChooseSite("North")
        Find(Of Button)("BTN_SelectAll").PerformClick()
        Assert.Equal({"Curb,North [x]", "Swale,North [x]"}, Items())
        Find(Of Button)("BTN_SelectNone").PerformClick()
        Assert.Equal({"Curb,North [ ]", "Swale,North [ ]"}, Items())
    End Sub

    <Fact>
    Public Sub PickAddsOrChecksTypedFeatureLinesAndDropsSites()
        ChooseSite("North")
        ' Toe and Loose come from outside North and are appended checked, in the order typed.
        ' Swale is already listed, so it is only checked. North is a site and is dropped. The
        ' unknown name selects nothing.
        Pick("Toe", "Swale", "North", "Loose", "Nothing of that name")
        Assert.Equal({"Curb,North [ ]", "Swale,North [x]", "Toe,South [x]", "Loose, [x]"}, Items())
    End Sub

    <Fact>
    Public Sub PickWithNothingSelectedLeavesTheList()
        ChooseSite("North")
        Find(Of ListView)("LSV_FL").Items(1).Checked = True
        ' No name matches, so the selection status is Error and the list, including Swale's check,
        ' stays as it was.
        Pick("Nothing of that name")
        Assert.Equal({"Curb,North [ ]", "Swale,North [x]"}, Items())
    End Sub

    <Fact>
    Public Sub SaveAsOffersCsvAndPutsTheChosenFileInTheReportName()
        ' This path does not exist yet, unlike one from GetTempFileName, which creates the file.
        Dim report = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".csv")
        Dim filters As String() = Nothing
        Click("BTN_SaveAs",
              Sub(dialog)
                  Dim boxes = dialog.Controls.OfType(Of ComboBox)()
                  filters = boxes.SelectMany(Function(b) b.Items.OfType(Of String)()).ToArray()
                  ' The dialog's file-name box is its only editable (DropDown) combo. The filter
                  ' texts are gathered from every combo in the dialog.
                  boxes.Single(Function(b) b.DropDownStyle = ComboBoxStyle.DropDown).Text = report
                  dialog.Controls.OfType(Of Button)().Single(Function(b) b.Text = "Save").PerformClick()
              End Sub)
        Assert.Contains("CSV File (*.csv)", filters)
        Assert.Equal(report, Find(Of TextBox)("TXT_ReportName").Text)
    End Sub

    <Fact>
    Public Sub CreateReportWritesTheCheckedFeatureLinesVertices()
        Dim report = IO.Path.GetTempFileName()
        ChooseSite("South")
        ' Loose belongs to no site, so nothing but its blank line is written for it.
        Pick("Curb", "Swale", "Loose")
        Find(Of TextBox)("TXT_ReportName").Text = report
        ' Under Mono, opening the written file afterwards fails.
        Assert.Equal({"Access denied"}, ClickReadingMessages("BTN_CreateReport"))
        ' Values are rounded to three decimals with trailing zeros dropped: 1234.56789 becomes
        ' 1234.568 and 102.0004 becomes 102. Swale's 2D vertices get ", 0.000" as their Z.
        Assert.Equal({"",
                      "Curb", "X, Y, Z", "", "1234.568,2000.123,101.5", "1250,2010.988,102", "",
                      "Swale", "X, Y, Z", "", "12.346,7.5, 0.000", "20,8, 0.000", "", ""},
                     IO.File.ReadAllLines(report))
    End Sub

    <Fact>
    Public Sub CreateReportWritesNothingForAFeatureLineNoLongerInItsSite()
        ChooseSite("North")
        Find(Of Button)("BTN_SelectAll").PerformClick()
        Dim other = IO.Path.GetTempFileName()
        IO.File.WriteAllText(other, "North" & vbLf & "Edge: 1,2")
        ' Opening the second drawing makes it the active document. Its North site holds only Edge,
        ' so the checked Curb and Swale are not found in it.
        Host.Open(other)
        Dim report = IO.Path.GetTempFileName()
        Find(Of TextBox)("TXT_ReportName").Text = report
        ClickReadingMessages("BTN_CreateReport")
        Assert.Equal({"", ""}, IO.File.ReadAllLines(report))
    End Sub

    <Fact>
    Public Sub CreateReportWithNoDrawingOpenClosesTheFile()
        Dim report = IO.Path.GetTempFileName()
        Find(Of TextBox)("TXT_ReportName").Text = report
        ' With no active document there is nothing to report from.
        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument = Nothing
        ClickReadingMessages("BTN_CreateReport")
        ' Opening with FileShare.None throws if the report file is still held open after the
        ' click.
        IO.File.Open(report, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None).Close()
    End Sub

    <Fact>
    Public Sub CreateReportWithoutAFileNameAsksForOne()
        ChooseSite("North")
        Find(Of Button)("BTN_SelectAll").PerformClick()
        ' The report name was never set, so the click only shows this message.
        Assert.Equal({"Filename for the report is Required !"}, ClickReadingMessages("BTN_CreateReport"))
    End Sub

End Class
