' A user control that lists Civil 3D feature lines, lets the user check some of them, and writes
' their vertex coordinates to a comma-separated text report that it then opens. Site names fill
' the combo box on load, and picking a site fills the list view. Feature lines can also be added
' to the list, already checked, by selecting them in the drawing. Every list item's text has the
' form "featureLineName,siteName". The report handler splits that text to find the site and
' feature line again by name. Each handler uses AcadDoc and CivilDoc only after GetBaseObjects
' returns True.
Imports System.IO

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.DatabaseServices

Public Class UC_FeaturLineReport

    ''' <summary>
    ''' Only the site combo is filled here, so the list view stays empty until a site is chosen or
    ''' feature lines are picked.
    ''' </summary>
    Private Sub UC_FeaturLineReport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Cbo_Site.Items.Clear()
        LSV_FL.Items.Clear()
        LSV_FL.CheckBoxes = True

        Try

            If GetBaseObjects() Then
                Dim Lock As DocumentLock = AcadDoc.LockDocument()
                Using tr As Transaction = Core.Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction
                    Dim siteIds As ObjectIdCollection = CivilDoc.GetSiteIds()
                    Dim site As Site = Nothing
                    For Each siteId As ObjectId In siteIds
                        site = TryCast(tr.GetObject(siteId, OpenMode.ForRead), Site)
                        Cbo_Site.Items.Add(site.Name)
                    Next
                End Using
                Lock.Dispose()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Writes, for each checked item, the feature line name, an "X, Y, Z" header, a blank line and
    ''' one rounded coordinate row per vertex. A blank line follows every list item, checked or not.
    ''' </summary>
    Private Sub BTN_CreateReport_Click(sender As Object, e As EventArgs) Handles BTN_CreateReport.Click

        Dim objWriter As System.IO.StreamWriter = Nothing
        Try
            ' An empty name is rejected before any file is opened.
            If TXT_ReportName.Text = "" Then
                MsgBox("Filename for the report is Required !", MsgBoxStyle.Critical)
                Exit Sub
            End If

            ' The file is created or overwritten here, before GetBaseObjects is checked, so a
            ' failed check still leaves an empty report.
            objWriter = New System.IO.StreamWriter(TXT_ReportName.Text)

            If GetBaseObjects() Then

                Dim Lock As DocumentLock = AcadDoc.LockDocument()
                Using tr As Transaction = Core.Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction
                    Dim SiteIds As ObjectIdCollection
                    SiteIds = CivilDoc.GetSiteIds()
                    Dim site As Site = Nothing
                    Dim mainFL As FeatureLine = Nothing
                    'loop thru listview and display those "checked" feature lines
                    For Each lvi As ListViewItem In LSV_FL.Items
                        If lvi.Checked Then

                            ' Split replaces this two-slot array; part 0 is the feature line name
                            ' and part 1 the site name. A name containing a comma shifts the
                            ' parts, so the lookups below then find no match.
                            Dim FLSite(1) As String
                            Dim strFL As String = lvi.SubItems(0).Text
                            FLSite = strFL.Split(",")
                            ' If no site name matches, site is Nothing.
                            For Each siteId As ObjectId In SiteIds
                                site = TryCast(tr.GetObject(siteId, OpenMode.ForRead), Site)
                                'name always return nothing, must iterate site to get name string
                                If site.Name = FLSite(1) Then
                                    Exit For
                                End If
                            Next
                            ' Without a match the loop ends holding the last site read, so it is
                            ' reset here. For example, with sites A and B and a search for C, site
                            ' ends as B and is cleared.
                            If site IsNot Nothing AndAlso site.Name <> FLSite(1) Then site = Nothing
                            ' The null-conditional call yields Nothing when site is Nothing, and
                            ' the loop below runs only when site is set.
                            Dim siteFeatureLineIds As ObjectIdCollection = site?.GetFeatureLineIds()

                            ' If no name matches, mainFL is Nothing and nothing is written for
                            ' the item.
                            mainFL = Nothing
                            If Not site Is Nothing Then
                                For Each siteFLId As ObjectId In siteFeatureLineIds
                                    mainFL = TryCast(tr.GetObject(siteFLId, OpenMode.ForRead), FeatureLine)
                                    ' Matching is by name, so if a site has two feature lines with
                                    ' the same name, only the first is reported.
                                    If mainFL.Name = FLSite(0) Then
                                        Exit For
                                    End If
                                Next
                                ' Same reset as for the site: a loop that ends without a match
                                ' would otherwise keep the last feature line read.
                                If mainFL IsNot Nothing AndAlso mainFL.Name <> FLSite(0) Then mainFL = Nothing
                            End If

                            If Not mainFL Is Nothing Then
                                'it's required to start a transaction and open
                                'the model space block table record
                                Dim db As Database = AcadDoc.Database
                                Dim bt As BlockTable
                                bt = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                                Dim btr As BlockTableRecord
                                btr = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                                'convert a FeatureLine object to a 3D or 2D polyline object.
                                Dim line3D As Polyline3d
                                Dim line2D As Polyline
                                Dim piv As Autodesk.AutoCAD.DatabaseServices.PolylineVertex3d
                                ' The base curve is either a 3D polyline or a 2D polyline, so at
                                ' most one of these casts succeeds. If neither does, only the name
                                ' and header lines are written.
                                line3D = TryCast(mainFL.BaseCurve, Polyline3d)
                                line2D = TryCast(mainFL.BaseCurve, Polyline)

                                objWriter.WriteLine(mainFL.Name)
                                objWriter.WriteLine("X, Y, Z")
                                objWriter.WriteLine()

                                'appending the newly created entities
                                If Not line3D Is Nothing Then
                                    ' The transaction is never committed, so disposing it at the
                                    ' end of the Using block discards this append and the later
                                    ' Erase.
                                    btr.AppendEntity(line3D)
                                    tr.AddNewlyCreatedDBObject(line3D, True)
                                    ' Enumerating the 3D polyline gives vertex ObjectIds, and each
                                    ' vertex is opened through the transaction to read its
                                    ' position.
                                    For Each vId As ObjectId In line3D
                                        piv = tr.GetObject(vId, OpenMode.ForRead)
                                        ' Each coordinate is rounded to three decimals, so
                                        ' 12.34567 is written as 12.346.
                                        objWriter.WriteLine(Math.Round(piv.Position.X, 3) & "," _
                                                            & Math.Round(piv.Position.Y, 3) & "," _
                                                            & Math.Round(piv.Position.Z, 3))
                                    Next

                                    line3D.Erase()

                                ElseIf Not line2D Is Nothing Then
                                    btr.AppendEntity(line2D)
                                    tr.AddNewlyCreatedDBObject(line2D, True)
                                    For i As Integer = 0 To line2D.NumberOfVertices - 1
                                        ' The 2D polyline holds only X and Y, so each row ends
                                        ' with a fixed 0.000 for Z.
                                        Dim pnt2D As Point2d = line2D.GetPoint2dAt(i)
                                        objWriter.WriteLine(Math.Round(pnt2D.X, 3) & "," & Math.Round(pnt2D.Y, 3) & ", 0.000")
                                    Next

                                    line2D.Erase()
                                End If

                            End If
                        End If
                        ' Runs for every item, so unchecked items also add a blank line.
                        objWriter.WriteLine()
                    Next

                End Using
                Lock.Dispose()
            End If
            objWriter.Close()

            ' The report is opened only if the file exists at the end.
            If System.IO.File.Exists(TXT_ReportName.Text) Then
                Process.Start(TXT_ReportName.Text)
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            ' Closing twice does no harm; this closes the file when the report stopped early.
            If objWriter IsNot Nothing Then objWriter.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Only the chosen path is stored; the report is written when the create button is clicked.
    ''' </summary>
    Private Sub BTN_SaveAs_Click(sender As Object, e As EventArgs) Handles BTN_SaveAs.Click
        SaveFileDialog1.Filter = "CSV File (*.csv)|*.csv"
        SaveFileDialog1.DefaultExt = "csv"
        SaveFileDialog1.ShowDialog()
        TXT_ReportName.Text = SaveFileDialog1.FileName
    End Sub

    ''' <summary>
    ''' Rebuilds the list from the chosen site, so checks and picked items from an earlier site are
    ''' cleared.
    ''' </summary>
    Private Sub Cbo_Site_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_Site.SelectedIndexChanged

        Try
            LSV_FL.Items.Clear()
            LSV_FL.CheckBoxes = True
            LSV_FL.FullRowSelect = True

            If GetBaseObjects() Then
                Dim Lock As DocumentLock = AcadDoc.LockDocument()
                Using tr As Transaction = Core.Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction
                    Dim SiteIds As ObjectIdCollection = CivilDoc.GetSiteIds()
                    Dim site As Site = Nothing
                    For Each siteId As ObjectId In SiteIds
                        site = TryCast(tr.GetObject(siteId, OpenMode.ForRead), Site)
                        'name always return nothing, must iterate site to get name string
                        If site.Name = Cbo_Site.SelectedItem Then
                            Exit For
                        End If
                    Next

                    If Not site Is Nothing Then
                        Dim siteFeatureLineIds As ObjectIdCollection = site.GetFeatureLineIds()
                        Dim siteFeatureLine As FeatureLine

                        For Each siteFeatureLineId As ObjectId In siteFeatureLineIds
                            siteFeatureLine = TryCast(tr.GetObject(siteFeatureLineId, OpenMode.ForRead), FeatureLine)
                            ' This "name,site" text is what the report handler splits to locate
                            ' the feature line again.
                            LSV_FL.Items.Add(siteFeatureLine.Name & "," & site.Name)
                        Next
                    End If
                End Using
                Lock.Dispose()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Checking an item is what includes it in the report.
    ''' </summary>
    Private Sub BTN_SelectAll_Click(sender As Object, e As EventArgs) Handles BTN_SelectAll.Click
        Try
            For Each lvi As ListViewItem In LSV_FL.Items
                lvi.Checked = True
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Unchecked items are skipped by the report but still produce a blank line in it.
    ''' </summary>
    Private Sub BTN_SelectNone_Click(sender As Object, e As EventArgs) Handles BTN_SelectNone.Click
        Try
            For Each lvi As ListViewItem In LSV_FL.Items
                lvi.Checked = False
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds picked feature lines to the list, checked, or checks their existing entries. Objects
    ''' that are not feature lines are ignored.
    ''' </summary>
    Private Sub BTN_PickSFL_Click(sender As Object, e As EventArgs) Handles BTN_PickSFL.Click

        If GetBaseObjects() Then
            LSV_FL.CheckBoxes = True

            Dim Lock As DocumentLock = Nothing
            Try
                ' The selection prompt runs before the document is locked, and the lock is taken
                ' only for the transaction that reads the picks.
                Dim PromptRes As PromptSelectionResult = AcadDoc.Editor.GetSelection()

                Lock = AcadDoc.LockDocument()
                Using tr As Transaction = Core.Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction

                    If PromptRes.Status = PromptStatus.OK Then
                        Dim FeatureLineSelection As SelectionSet = PromptRes.Value
                        For Each selectedObject As SelectedObject In FeatureLineSelection

                            If Not IsDBNull(selectedObject) Then
                                Dim selectedFeatureLine As FeatureLine = TryCast(tr.GetObject(selectedObject.ObjectId, OpenMode.ForRead), FeatureLine)
                                If selectedFeatureLine IsNot Nothing Then
                                    Dim SiteIds As ObjectIdCollection
                                    SiteIds = CivilDoc.GetSiteIds()
                                    Dim site As Site = Nothing
                                    Dim sitename As String = ""

                                    ' Every site is searched for the picked feature line's
                                    ' ObjectId. sitename keeps the owning site's name and stays
                                    ' empty if no site lists it.
                                    For Each siteId As ObjectId In SiteIds
                                        site = TryCast(tr.GetObject(siteId, OpenMode.ForRead), Site)

                                        ' Exit For below leaves only this inner loop, so the outer
                                        ' loop still reads the remaining sites.
                                        For Each siteFeatureLineId As ObjectId In site.GetFeatureLineIds()
                                            If (siteFeatureLineId = selectedFeatureLine.ObjectId) Then
                                                sitename = site.Name
                                                Exit For
                                            End If
                                        Next

                                    Next
                                    Dim itemText As String
                                    itemText = selectedFeatureLine.Name & "," & sitename
                                    Dim match As Boolean = False

                                    ' Comparing the full "name,site" text prevents duplicate
                                    ' entries when a feature line is picked twice or is already
                                    ' listed from the site combo.
                                    For Each item As ListViewItem In LSV_FL.Items
                                        If item.Text = itemText Then
                                            item.Checked = True
                                            match = True
                                            Exit For
                                        End If
                                    Next

                                    If match = False Then
                                        LSV_FL.Items.Add(selectedFeatureLine.Name & "," & sitename)
                                        ' The new item is the last one in the list, so indexing by
                                        ' Count - 1 checks it.
                                        LSV_FL.Items.Item(LSV_FL.Items.Count - 1).Checked = True
                                    End If

                                End If
                            End If
                        Next

                    End If

                End Using
                Lock.Dispose()

            Catch ex As Exception
                ' The lock is disposed here as well because an exception skips the Dispose call
                ' after the Using block.
                If Lock IsNot Nothing Then Lock.Dispose()
                MsgBox(ex.Message)
            End Try
        End If

    End Sub

End Class
