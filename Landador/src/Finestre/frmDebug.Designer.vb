Namespace Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDebug
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.btnChiudi = New System.Windows.Forms.Button
        Me.btnAdd1_2 = New System.Windows.Forms.Button
        Me.btnAdd1_3 = New System.Windows.Forms.Button
        Me.btnAdd1_10 = New System.Windows.Forms.Button
        Me.btnResetAll = New System.Windows.Forms.Button
        Me.btnSet1234 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btnChiudi
        '
        Me.btnChiudi.Location = New System.Drawing.Point(390, 254)
        Me.btnChiudi.Name = "btnChiudi"
        Me.btnChiudi.Size = New System.Drawing.Size(117, 33)
        Me.btnChiudi.TabIndex = 0
        Me.btnChiudi.Text = "Chiudi"
        Me.btnChiudi.UseVisualStyleBackColor = True
        '
        'btnAdd1_2
        '
        Me.btnAdd1_2.Location = New System.Drawing.Point(12, 12)
        Me.btnAdd1_2.Name = "btnAdd1_2"
        Me.btnAdd1_2.Size = New System.Drawing.Size(206, 25)
        Me.btnAdd1_2.TabIndex = 1
        Me.btnAdd1_2.Text = "Add 1 + 2"
        Me.btnAdd1_2.UseVisualStyleBackColor = True
        '
        'btnAdd1_3
        '
        Me.btnAdd1_3.Location = New System.Drawing.Point(12, 43)
        Me.btnAdd1_3.Name = "btnAdd1_3"
        Me.btnAdd1_3.Size = New System.Drawing.Size(206, 25)
        Me.btnAdd1_3.TabIndex = 2
        Me.btnAdd1_3.Text = "Add 1 + 3"
        Me.btnAdd1_3.UseVisualStyleBackColor = True
        '
        'btnAdd1_10
        '
        Me.btnAdd1_10.Location = New System.Drawing.Point(12, 74)
        Me.btnAdd1_10.Name = "btnAdd1_10"
        Me.btnAdd1_10.Size = New System.Drawing.Size(206, 25)
        Me.btnAdd1_10.TabIndex = 3
        Me.btnAdd1_10.Text = "Add 1 .. 10"
        Me.btnAdd1_10.UseVisualStyleBackColor = True
        '
        'btnResetAll
        '
        Me.btnResetAll.Location = New System.Drawing.Point(12, 105)
        Me.btnResetAll.Name = "btnResetAll"
        Me.btnResetAll.Size = New System.Drawing.Size(206, 25)
        Me.btnResetAll.TabIndex = 4
        Me.btnResetAll.Text = "Reset All"
        Me.btnResetAll.UseVisualStyleBackColor = True
        '
        'btnSet1234
        '
        Me.btnSet1234.Location = New System.Drawing.Point(12, 136)
        Me.btnSet1234.Name = "btnSet1234"
        Me.btnSet1234.Size = New System.Drawing.Size(206, 25)
        Me.btnSet1234.TabIndex = 5
        Me.btnSet1234.Text = "Set 1-2-3-..."
        Me.btnSet1234.UseVisualStyleBackColor = True
        '
        'frmDebug
        '
        Me.AcceptButton = Me.btnChiudi
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(519, 299)
        Me.Controls.Add(Me.btnSet1234)
        Me.Controls.Add(Me.btnResetAll)
        Me.Controls.Add(Me.btnAdd1_10)
        Me.Controls.Add(Me.btnAdd1_3)
        Me.Controls.Add(Me.btnAdd1_2)
        Me.Controls.Add(Me.btnChiudi)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDebug"
        Me.ShowInTaskbar = False
        Me.Text = " Debug Form"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnChiudi As System.Windows.Forms.Button
    Friend WithEvents btnAdd1_2 As System.Windows.Forms.Button
    Friend WithEvents btnAdd1_3 As System.Windows.Forms.Button
    Friend WithEvents btnAdd1_10 As System.Windows.Forms.Button
    Friend WithEvents btnResetAll As System.Windows.Forms.Button
    Friend WithEvents btnSet1234 As System.Windows.Forms.Button
End Class
End Namespace
