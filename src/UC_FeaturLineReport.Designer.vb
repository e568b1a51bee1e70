<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UC_FeaturLineReport
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UC_FeaturLineReport))
        Me.BTN_CreateReport = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.BTN_PickSFL = New System.Windows.Forms.Button()
        Me.Cbo_Site = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TXT_ReportName = New System.Windows.Forms.TextBox()
        Me.BTN_SaveAs = New System.Windows.Forms.Button()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.LSV_FL = New System.Windows.Forms.ListView()
        Me.BTN_SelectAll = New System.Windows.Forms.Button()
        Me.BTN_SelectNone = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'BTN_CreateReport
        '
        Me.BTN_CreateReport.Location = New System.Drawing.Point(210, 432)
        Me.BTN_CreateReport.Name = "BTN_CreateReport"
        Me.BTN_CreateReport.Size = New System.Drawing.Size(88, 23)
        Me.BTN_CreateReport.TabIndex = 0
        Me.BTN_CreateReport.Text = "Create Report"
        Me.BTN_CreateReport.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(221, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "This reports displays  X,Y,Z at point locations "
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(210, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "for the selected NAMED Site Feature Lines"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(25, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Site"
        '
        'BTN_PickSFL
        '
        Me.BTN_PickSFL.Image = CType(resources.GetObject("BTN_PickSFL.Image"), System.Drawing.Image)
        Me.BTN_PickSFL.Location = New System.Drawing.Point(276, 141)
        Me.BTN_PickSFL.Name = "BTN_PickSFL"
        Me.BTN_PickSFL.Size = New System.Drawing.Size(22, 21)
        Me.BTN_PickSFL.TabIndex = 4
        Me.BTN_PickSFL.Text = " "
        Me.BTN_PickSFL.UseVisualStyleBackColor = True
        '
        'Cbo_Site
        '
        Me.Cbo_Site.FormattingEnabled = True
        Me.Cbo_Site.Location = New System.Drawing.Point(53, 67)
        Me.Cbo_Site.Name = "Cbo_Site"
        Me.Cbo_Site.Size = New System.Drawing.Size(172, 21)
        Me.Cbo_Site.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 117)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(71, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Feature Lines"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 352)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(144, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Save Feature Line Report to:"
        '
        'TXT_ReportName
        '
        Me.TXT_ReportName.Location = New System.Drawing.Point(10, 368)
        Me.TXT_ReportName.Name = "TXT_ReportName"
        Me.TXT_ReportName.Size = New System.Drawing.Size(260, 20)
        Me.TXT_ReportName.TabIndex = 10
        '
        'BTN_SaveAs
        '
        Me.BTN_SaveAs.Image = CType(resources.GetObject("BTN_SaveAs.Image"), System.Drawing.Image)
        Me.BTN_SaveAs.Location = New System.Drawing.Point(276, 367)
        Me.BTN_SaveAs.Name = "BTN_SaveAs"
        Me.BTN_SaveAs.Size = New System.Drawing.Size(22, 21)
        Me.BTN_SaveAs.TabIndex = 11
        Me.BTN_SaveAs.UseVisualStyleBackColor = True
        '
        'LSV_FL
        '
        Me.LSV_FL.Location = New System.Drawing.Point(27, 141)
        Me.LSV_FL.Name = "LSV_FL"
        Me.LSV_FL.Size = New System.Drawing.Size(243, 165)
        Me.LSV_FL.TabIndex = 15
        Me.LSV_FL.UseCompatibleStateImageBehavior = False
        Me.LSV_FL.View = System.Windows.Forms.View.List
        '
        'BTN_SelectAll
        '
        Me.BTN_SelectAll.Image = CType(resources.GetObject("BTN_SelectAll.Image"), System.Drawing.Image)
        Me.BTN_SelectAll.Location = New System.Drawing.Point(276, 171)
        Me.BTN_SelectAll.Name = "BTN_SelectAll"
        Me.BTN_SelectAll.Size = New System.Drawing.Size(22, 23)
        Me.BTN_SelectAll.TabIndex = 16
        Me.BTN_SelectAll.UseVisualStyleBackColor = True
        '
        'BTN_SelectNone
        '
        Me.BTN_SelectNone.Image = CType(resources.GetObject("BTN_SelectNone.Image"), System.Drawing.Image)
        Me.BTN_SelectNone.Location = New System.Drawing.Point(276, 200)
        Me.BTN_SelectNone.Name = "BTN_SelectNone"
        Me.BTN_SelectNone.Size = New System.Drawing.Size(22, 23)
        Me.BTN_SelectNone.TabIndex = 17
        Me.BTN_SelectNone.UseVisualStyleBackColor = True
        '
        'UC_FeaturLineReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.BTN_SelectNone)
        Me.Controls.Add(Me.BTN_SelectAll)
        Me.Controls.Add(Me.LSV_FL)
        Me.Controls.Add(Me.BTN_SaveAs)
        Me.Controls.Add(Me.TXT_ReportName)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Cbo_Site)
        Me.Controls.Add(Me.BTN_PickSFL)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.BTN_CreateReport)
        Me.Name = "UC_FeaturLineReport"
        Me.Size = New System.Drawing.Size(315, 475)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BTN_CreateReport As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents BTN_PickSFL As System.Windows.Forms.Button
    Friend WithEvents Cbo_Site As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TXT_ReportName As System.Windows.Forms.TextBox
    Friend WithEvents BTN_SaveAs As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents LSV_FL As System.Windows.Forms.ListView
    Friend WithEvents BTN_SelectAll As System.Windows.Forms.Button
    Friend WithEvents BTN_SelectNone As System.Windows.Forms.Button

End Class
