Imports B1.Forms.Adapters
Namespace MVVM.Views

    <CLSCompliant(False)>
    Partial Class ZoomView
        Inherits B1.Forms.Adapters.FormAdapter

        Friend btnCancel As B1.Forms.Adapters.ButtonAdapter
        Friend grid As B1.Forms.Adapters.GridAdapter
        Friend btnSel As B1.Forms.Adapters.ButtonAdapter

        Public Sub InitializeComponent()
            Me.btnCancel = New B1.Forms.Adapters.ButtonAdapter()
            Me.grid = New B1.Forms.Adapters.GridAdapter()
            Me.btnSel = New B1.Forms.Adapters.ButtonAdapter()
            Me.SuspendLayout()
            '
            'btnCancel
            '
            Me.btnCancel.AffectsFormMode = True
            Me.btnCancel.ButtonType = Nothing
            Me.btnCancel.Caption = "Cancelar"
            Me.btnCancel.ChooseFromListUID = ""
            Me.btnCancel.Description = ""
            Me.btnCancel.DisplayDesc = False
            Me.btnCancel.FontSize = -1
            Me.btnCancel.FromPane = Nothing
            Me.btnCancel.Image = ""
            Me.btnCancel.LinkTo = ""
            Me.btnCancel.Location = New System.Drawing.Point(94, 438)
            Me.btnCancel.Name = "btnCancel"
            Me.btnCancel.RightJustified = False
            Me.btnCancel.Size = New System.Drawing.Size(76, 20)
            Me.btnCancel.TabIndex = 13
            Me.btnCancel.Text = "Cancelar"
            Me.btnCancel.TextStyle = Nothing
            Me.btnCancel.ToPane = Nothing
            Me.btnCancel.UseVisualStyleBackColor = True
            Me.btnCancel.WithEvents = True
            '
            'grid
            '
            Me.grid.AffectsFormMode = True
            Me.grid.BackColor = -1
            Me.grid.CollapseLevel = Nothing
            Me.grid.DataTable = Nothing
            Me.grid.Description = ""
            Me.grid.DisplayDesc = False
            Me.grid.FontSize = -1
            Me.grid.FromPane = Nothing
            Me.grid.LinkTo = ""
            Me.grid.Location = New System.Drawing.Point(18, 18)
            Me.grid.Name = "grid"
            Me.grid.RightJustified = False
            Me.grid.SelectionMode = SAPbouiCOM.BoMatrixSelect.ms_Auto
            Me.grid.Size = New System.Drawing.Size(924, 403)
            Me.grid.TabIndex = 38
            Me.grid.TextStyle = Nothing
            Me.grid.ToPane = Nothing
            Me.grid.WithEvents = True
            '
            'btnSel
            '
            Me.btnSel.AffectsFormMode = True
            Me.btnSel.ButtonType = Nothing
            Me.btnSel.Caption = "Selecionar"
            Me.btnSel.ChooseFromListUID = ""
            Me.btnSel.Description = ""
            Me.btnSel.DisplayDesc = False
            Me.btnSel.FontSize = -1
            Me.btnSel.FromPane = Nothing
            Me.btnSel.Image = ""
            Me.btnSel.LinkTo = ""
            Me.btnSel.Location = New System.Drawing.Point(18, 438)
            Me.btnSel.Name = "btnSel"
            Me.btnSel.RightJustified = False
            Me.btnSel.Size = New System.Drawing.Size(70, 20)
            Me.btnSel.TabIndex = 156
            Me.btnSel.Text = "Selecionar"
            Me.btnSel.TextStyle = Nothing
            Me.btnSel.ToPane = Nothing
            Me.btnSel.UseVisualStyleBackColor = True
            Me.btnSel.WithEvents = True
            '
            'ZoomView
            '
            Me.Cacheable = False
            Me.WithEvents = True
            Me.Controls.Add(Me.btnSel)
            Me.Controls.Add(Me.btnCancel)
            Me.Controls.Add(Me.grid)
            Me.LocationCenter = True
            Me.Name = "ZoomView"
            Me.Size = New System.Drawing.Size(974, 480)
            Me.Title = "Lista de Escolha"
            Me.ResumeLayout(False)

        End Sub

#Region "IDisposable Support"
        Private disposedValue As Boolean ' Para detectar chamadas redundantes

        ' IDisposable
        Protected Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    _selectedIndexHandler = Nothing
                    MyBase.Dispose()
                End If
                Me.disposedValue = True
            End If
        End Sub

        ' Este código adicionado pelo Visual Basic para permitir que o objeto descartável seja descartado corretamente.
        Public Sub Dispose()
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class
End Namespace
