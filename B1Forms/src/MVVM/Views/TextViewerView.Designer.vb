Imports B1.Forms.Adapters

Namespace MVVM.Views

	<CLSCompliant(False)>
	Partial Class TextViewerView
        Inherits B1.Forms.Adapters.FormAdapter

        Friend btnFechar As ButtonAdapter
        Friend txt1 As EditTextAdapter
        'Nota: o procedimento a seguir é exigido pelo Windows Form Designer
        'Ele pode ser modificado usando o Windows Form Designer.   
        'Não o modifique usando o editor de códigos.
        Public Sub InitializeComponent()
            Me.btnFechar = New B1.Forms.Adapters.ButtonAdapter()
            Me.txt1 = New B1.Forms.Adapters.EditTextAdapter()
            Me.SuspendLayout()
            '
            'txt1
            '
            Me.txt1.Active = Nothing
            Me.txt1.AffectsFormMode = True
            Me.txt1.BackColor = -1
            Me.txt1.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.txt1.DataSourceTableName = Nothing
            Me.txt1.DataSourceUID = Nothing
            Me.txt1.Description = ""
            Me.txt1.DisplayDesc = False
            Me.txt1.FontSize = -1
            Me.txt1.FromPane = Nothing
            Me.txt1.LenDataSource = Nothing
            Me.txt1.LinkTo = ""
            Me.txt1.Location = New System.Drawing.Point(13, 13)
            Me.txt1.Multiline = True
            Me.txt1.Name = "txt1"
            Me.txt1.QuebraAutomaticaLinha = True
            Me.txt1.RightJustified = False
            Me.txt1.ScrollBars = Nothing
            Me.txt1.ShowSearchIconOnGotFocus = False
            Me.txt1.Size = New System.Drawing.Size(932, 415)
            Me.txt1.String = ""
            Me.txt1.SuppressZeros = Nothing
            Me.txt1.TabIndex = 87
            Me.txt1.TabOrder = 1
            Me.txt1.TextStyle = Nothing
            Me.txt1.ToPane = 1
            Me.txt1.TypeDataSource = SAPbouiCOM.BoDataType.dt_SHORT_TEXT
            Me.txt1.Value = ""
            Me.txt1.Visible = True
            Me.txt1.WithEvents = False
            '
            'btnFechar
            '
            Me.btnFechar.AffectsFormMode = True
            Me.btnFechar.ButtonType = Nothing
            Me.btnFechar.Caption = "Fechar"
            Me.btnFechar.ChooseFromListUID = ""
            Me.btnFechar.Description = ""
            Me.btnFechar.DisplayDesc = False
            Me.btnFechar.FontSize = -1
            Me.btnFechar.FromPane = Nothing
            Me.btnFechar.Image = ""
            Me.btnFechar.LinkTo = ""
            Me.btnFechar.Location = New System.Drawing.Point(13, 434)
            Me.btnFechar.Name = "btnFechar"
            Me.btnFechar.RightJustified = False
            Me.btnFechar.Size = New System.Drawing.Size(70, 20)
            Me.btnFechar.TabIndex = 88
            Me.btnFechar.Text = "Fechar"
            Me.btnFechar.TextStyle = Nothing
            Me.btnFechar.ToPane = Nothing
            Me.btnFechar.UseVisualStyleBackColor = True
            Me.btnFechar.WithEvents = True
            '
            'TextViewer
            '
            Me.Cacheable = False
            Me.WithEvents = True
            Me.Controls.Add(Me.btnFechar)
            Me.Controls.Add(Me.txt1)
            Me.LocationCenter = True
            Me.Name = "TextViewer"
            Me.Size = New System.Drawing.Size(974, 480)
            Me.Title = "Visualizador de Texto"
            Me.ResumeLayout(False)

        End Sub

#Region "IDisposable Support"
        Private disposedValue As Boolean ' Para detectar chamadas redundantes

        ' IDisposable
        Protected Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    MyBase.Dispose()
                End If
                Me.disposedValue = True
            End If
        End Sub

        Public Sub Dispose()
            Dispose(True)
            ' Este código adicionado pelo Visual Basic para permitir que o objeto descartável seja descartado corretamente.
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class
End Namespace
