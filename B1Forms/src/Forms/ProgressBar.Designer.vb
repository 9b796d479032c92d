Namespace Forms
Partial Public Class ProgressBar
    Inherits B1.Forms.Adapters.FormAdapter

    Friend WithEvents lblCapt As B1.Forms.Adapters.StaticTextAdapter
    Friend WithEvents lblTime As B1.Forms.Adapters.StaticTextAdapter

    Private Sub InitializeComponent()
        Me.lblCapt = New B1.Forms.Adapters.StaticTextAdapter()
        Me.lblTime = New B1.Forms.Adapters.StaticTextAdapter()
        Me.SuspendLayout()
        '
        'lblCapt
        '
        Me.lblCapt.AffectsFormMode = True
        Me.lblCapt.Caption = ""
        Me.lblCapt.Description = ""
        Me.lblCapt.DisplayDesc = False
        Me.lblCapt.FontSize = -1
        Me.lblCapt.FromPane = 0
        Me.lblCapt.Image = Nothing
        Me.lblCapt.LinkTo = "ddlFil"
        Me.lblCapt.Location = New System.Drawing.Point(7, 26)
        Me.lblCapt.Name = "lblCapt"
        Me.lblCapt.RightJustified = False
        Me.lblCapt.Size = New System.Drawing.Size(496, 14)
        Me.lblCapt.TabIndex = 100
        Me.lblCapt.TextStyle = CType(0, SAPbouiCOM.BoTextStyle)
        Me.lblCapt.ToPane = 0
        Me.lblCapt.WithEvents = False
        '
        'lblTime
        '
        Me.lblTime.AffectsFormMode = True
        Me.lblTime.Caption = "Em execução. Tempo decorrido:: 00:00:00"
        Me.lblTime.Description = ""
        Me.lblTime.DisplayDesc = False
        Me.lblTime.FontSize = -1
        Me.lblTime.FromPane = 0
        Me.lblTime.Image = Nothing
        Me.lblTime.LinkTo = "ddlFil"
        Me.lblTime.Location = New System.Drawing.Point(7, 9)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.RightJustified = False
        Me.lblTime.Size = New System.Drawing.Size(496, 14)
        Me.lblTime.TabIndex = 101
        Me.lblTime.Text = "Em execução. Tempo decorrido:: 00:00:00"
        Me.lblTime.TextStyle = CType(0, SAPbouiCOM.BoTextStyle)
        Me.lblTime.ToPane = 0
        Me.lblTime.WithEvents = False
        '
        'ProgressBar
        '
        Me.BorderType = 3
        Me.Controls.Add(Me.lblTime)
        Me.Controls.Add(Me.lblCapt)
        Me.LocationCenter = True
        Me.Name = "ProgressBar"
        Me.Size = New System.Drawing.Size(506, 74)
        Me.Title = ""
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
