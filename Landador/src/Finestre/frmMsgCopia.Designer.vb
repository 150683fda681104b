Namespace Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMsgCopia
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMsgCopia))
        Me.btnRinomina = New System.Windows.Forms.Button
        Me.btnSovrascrivi = New System.Windows.Forms.Button
        Me.btnTralascia = New System.Windows.Forms.Button
        Me.btnAnnulla = New System.Windows.Forms.Button
        Me.lblNomeVariabile = New System.Windows.Forms.Label
        Me.btnRinominaAll = New System.Windows.Forms.Button
        Me.btnSovrascriviAll = New System.Windows.Forms.Button
        Me.btnTralasciaAll = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btnRinomina
        '
        resources.ApplyResources(Me.btnRinomina, "btnRinomina")
        Me.btnRinomina.Name = "btnRinomina"
        '
        'btnSovrascrivi
        '
        Me.btnSovrascrivi.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btnSovrascrivi, "btnSovrascrivi")
        Me.btnSovrascrivi.Name = "btnSovrascrivi"
        '
        'btnTralascia
        '
        Me.btnTralascia.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btnTralascia, "btnTralascia")
        Me.btnTralascia.Name = "btnTralascia"
        '
        'btnAnnulla
        '
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btnAnnulla, "btnAnnulla")
        Me.btnAnnulla.Name = "btnAnnulla"
        '
        'lblNomeVariabile
        '
        resources.ApplyResources(Me.lblNomeVariabile, "lblNomeVariabile")
        Me.lblNomeVariabile.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblNomeVariabile.Name = "lblNomeVariabile"
        '
        'btnRinominaAll
        '
        resources.ApplyResources(Me.btnRinominaAll, "btnRinominaAll")
        Me.btnRinominaAll.Name = "btnRinominaAll"
        '
        'btnSovrascriviAll
        '
        Me.btnSovrascriviAll.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btnSovrascriviAll, "btnSovrascriviAll")
        Me.btnSovrascriviAll.Name = "btnSovrascriviAll"
        '
        'btnTralasciaAll
        '
        Me.btnTralasciaAll.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btnTralasciaAll, "btnTralasciaAll")
        Me.btnTralasciaAll.Name = "btnTralasciaAll"
        '
        'frmMsgCopia
        '
        Me.AcceptButton = Me.btnRinomina
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.btnAnnulla
        Me.Controls.Add(Me.btnTralasciaAll)
        Me.Controls.Add(Me.btnSovrascriviAll)
        Me.Controls.Add(Me.btnRinominaAll)
        Me.Controls.Add(Me.lblNomeVariabile)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnTralascia)
        Me.Controls.Add(Me.btnSovrascrivi)
        Me.Controls.Add(Me.btnRinomina)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMsgCopia"
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnRinomina As System.Windows.Forms.Button
    Friend WithEvents btnSovrascrivi As System.Windows.Forms.Button
    Friend WithEvents btnTralascia As System.Windows.Forms.Button
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
    Friend WithEvents btnRinominaAll As System.Windows.Forms.Button
    Friend WithEvents btnSovrascriviAll As System.Windows.Forms.Button
    Friend WithEvents btnTralasciaAll As System.Windows.Forms.Button
    Friend WithEvents lblNomeVariabile As System.Windows.Forms.Label
End Class
End Namespace
