' Shows a modal dialog that lets the user choose how a copy should treat a given variable, and
' returns that choice. ShowFormCopia creates the form, calls Init to set the caption and the
' message, shows the form modally, disposes it and then returns the value that the button handler
' stored before closing.
Imports Landador.Extensions

Namespace Finestre
Friend Class frmMsgCopia

    Enum FormCopiaReturn
        Rename
        Overwrite
        Tralascia
        RenameAll
        OverwriteAll
        TralasciaAll
        Cancel
    End Enum
    ''' <summary>
    ''' Starts as Rename, the enum's zero value, so closing the dialog without pressing a button
    ''' returns Rename.
    ''' </summary>
    Private mReturnValue As FormCopiaReturn

    ''' <summary>
    ''' Passes compatible = True, so the message uses the VariabileEsistente text.
    ''' </summary>
    Friend Overloads Sub Init(ByVal var As Driver.Variabile)
        Init(var, True)
    End Sub
    Friend Overloads Sub Init(ByVal var As Driver.Variabile, ByVal compatible As Boolean)
        Me.Text = " " & Configurazione.App.Nome
        If compatible Then
            Me.lblNomeVariabile.Text = Risorse.TestiCommon.VariabileEsistente.FormatWith(var.Name)
        Else
            Me.lblNomeVariabile.Text = Risorse.TestiCommon.VariabileNonCompatibile.FormatWith(var.Name)
        End If
    End Sub

    Public ReadOnly Property ReturnValue() As FormCopiaReturn
        Get
            Return mReturnValue
        End Get
    End Property

    Public Shared Function ShowFormCopia(ByVal var As Driver.Variabile, Optional ByVal compatible As Boolean = True, Optional ByVal owner As IWin32Window = Nothing) As FormCopiaReturn
        Dim form As New frmMsgCopia()

        With form
            .Init(var, compatible)
            .ShowDialog(owner)
            .Dispose()
        End With

        ' ReturnValue only reads a private field, so it can still be read after Dispose.
        Return form.ReturnValue
    End Function

#Region "form behavior"
    Private Sub Form_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Icon = Landador.AssemblyVersion.Icon
        ' Owner is set only when ShowDialog received an owner; otherwise the form keeps its own
        ' back color.
        If Not (Me.Owner Is Nothing) Then
            BackColor = Me.Owner.BackColor
        End If
    End Sub
#End Region

#Region "Gestione Bottoni"
    Private Sub btn_Click(sender As Object, e As EventArgs) Handles btnSovrascrivi.Click, btnTralascia.Click, btnAnnulla.Click, btnRinomina.Click, btnTralasciaAll.Click, btnSovrascriviAll.Click, btnRinominaAll.Click
        ' The handler matches on the control's Name, so a renamed button leaves mReturnValue
        ' unchanged but still closes the form.
        Select Case CType(sender, Button).Name
            Case "btnRinomina"
                mReturnValue = FormCopiaReturn.Rename
            Case "btnRinominaAll"
                mReturnValue = FormCopiaReturn.RenameAll
            Case "btnSovrascrivi"
                mReturnValue = FormCopiaReturn.Overwrite
            Case "btnSovrascriviAll"
                mReturnValue = FormCopiaReturn.OverwriteAll
            Case "btnTralascia"
                mReturnValue = FormCopiaReturn.Tralascia
            Case "btnTralasciaAll"
                mReturnValue = FormCopiaReturn.TralasciaAll
            Case "btnAnnulla"
                mReturnValue = FormCopiaReturn.Cancel
        End Select
        Me.Close()
    End Sub
#End Region
End Class

End Namespace
