Namespace Controlli

    ''' <summary>
    ''' Barra in fondo ai dialoghi: OK, Annulla, Applica, Aiuto e la navigazione tra gli elementi
    ''' (primo, precedente, successivo, ultimo).
    ''' </summary>
    Public Class NavigationBar
        Inherits UserControl

#Region " Tipi "
        ''' <summary>
        ''' navigazione_Click maps each navigation button to one of these values. Last is its
        ''' default.
        ''' </summary>
        Public Enum PerformScrollType
            First
            Previous
            [Next]
            Last
        End Enum

        ''' <summary>
        ''' The handler is a single delegate held in the PerformScroll property, not an event, so
        ''' assigning it replaces any earlier handler.
        ''' </summary>
        Public Delegate Sub PerformScrollHandler(ByVal type As PerformScrollType)
#End Region

#Region " Eventi "
        ''' <summary>
        ''' These events are raised with the bar itself as sender, not the button that was clicked.
        ''' </summary>
        Public Event ButtonOkClick As EventHandler
        Public Event ButtonApplyClick As EventHandler
        Public Event ButtonHelpClick As EventHandler
#End Region

#Region " Controlli "
        ''' <summary>
        ''' WithEvents lets the Handles clauses below bind the click handlers. The buttons are
        ''' created in the constructor.
        ''' </summary>
        Friend WithEvents btnOK As Button
        Friend WithEvents btnCancel As Button
        Friend WithEvents btnApply As Button
        Friend WithEvents btnHelp As Button
        Friend WithEvents btnFirst As Button
        Friend WithEvents btnPrevious As Button
        Friend WithEvents btnNext As Button
        Friend WithEvents btnLast As Button
        Private pnlNav As FlowLayoutPanel
        Private mNavigationBarVisible As Boolean = True
#End Region

#Region " Costruttore "
        Public Sub New()
            ' Captions are in English only when the UI language is "en"; in every other case they
            ' are Italian.
            Dim en As Boolean = Globalization.CultureInfo.CurrentUICulture.TwoLetterISOLanguageName = "en"
            btnOK = nuovoBottone("OK", 70)
            btnCancel = nuovoBottone(If(en, "Cancel", "Annulla"), 70)
            ' Only Cancel has a DialogResult, so it closes a modal form on its own. OK only raises
            ' ButtonOkClick, so the host form must close itself.
            btnCancel.DialogResult = DialogResult.Cancel
            btnApply = nuovoBottone(If(en, "Apply", "Applica"), 70)
            btnHelp = nuovoBottone(If(en, "Help", "Aiuto"), 70)
            btnFirst = nuovoBottone("|<", 26)
            btnPrevious = nuovoBottone("<", 26)
            btnNext = nuovoBottone(">", 26)
            btnLast = nuovoBottone(">|", 26)

            ' pnlNav is kept in a field so that NavigationBarVisible can hide the whole group of
            ' navigation buttons.
            pnlNav = New FlowLayoutPanel With {.Dock = DockStyle.Left, .AutoSize = True, .WrapContents = False}
            pnlNav.Controls.AddRange(New Control() {btnFirst, btnPrevious, btnNext, btnLast})
            Dim pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Right, .AutoSize = True, .WrapContents = False,
                                                         .FlowDirection = FlowDirection.RightToLeft}
            pnlButtons.Controls.AddRange(New Control() {btnHelp, btnApply, btnCancel, btnOK})
            Controls.Add(pnlButtons)
            Controls.Add(pnlNav)
            ' The bar is 33 pixels high and docked to the bottom of its parent.
            Height = 33
            Dock = DockStyle.Bottom

            ' Starting state: index -1, count 0, valid, unmodified. OK is enabled; Apply and all
            ' four navigation buttons are disabled.
            UpdateNavButtons(-1, 0, True, False)
        End Sub

        Private Shared Function nuovoBottone(ByVal testo As String, ByVal larghezza As Integer) As Button
            Return New Button With {.Text = testo, .Width = larghezza, .UseVisualStyleBackColor = True}
        End Function
#End Region

#Region " Proprietà "
        ''' <summary>
        ''' Chiamata con il tipo di spostamento quando si preme un bottone di navigazione.
        ''' </summary>
        Public Property PerformScroll As PerformScrollHandler

        ''' <summary>
        ''' Mostra o nasconde i bottoni di navigazione.
        ''' </summary>
        Public Property NavigationBarVisible As Boolean
            Get
                Return mNavigationBarVisible
            End Get
            Set(ByVal value As Boolean)
                mNavigationBarVisible = value
                ' Only visibility changes. The Enabled states set by UpdateNavButtons stay as they
                ' were.
                pnlNav.Visible = value
            End Set
        End Property
#End Region

#Region " Stato dei bottoni "
        ''' <summary>
        ''' OK solo con dati validi, Applica solo con dati validi e modificati; la navigazione solo con
        ''' dati validi e verso un elemento che esiste (index -1: elemento nuovo, non ancora in lista).
        ''' </summary>
        Public Sub UpdateNavButtons(ByVal index As Integer, ByVal count As Integer, ByVal isOK As Boolean, ByVal modified As Boolean)
            ' OK and Apply follow the same rules as the two-argument overload. This overload adds
            ' only the navigation buttons.
            UpdateNavButtons(isOK, modified)
            ' Navigation needs valid data and an index inside the list. For index 0 and count 3,
            ' First and Previous are off while Next and Last are on. For index 2 and count 3 it is
            ' the reverse. For index 0 and count 1, all four are off.
            Dim inLista As Boolean = isOK AndAlso index >= 0 AndAlso index < count
            btnFirst.Enabled = inLista AndAlso index > 0
            ' Previous always mirrors First, and Last always mirrors Next. Stepping and jumping
            ' are enabled under the same conditions.
            btnPrevious.Enabled = btnFirst.Enabled
            btnNext.Enabled = inLista AndAlso index < count - 1
            btnLast.Enabled = btnNext.Enabled
        End Sub

        Public Sub UpdateNavButtons(ByVal isOK As Boolean, ByVal modified As Boolean)
            btnOK.Enabled = isOK
            btnApply.Enabled = isOK AndAlso modified
        End Sub
#End Region

#Region " Click "
        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            RaiseEvent ButtonOkClick(Me, e)
        End Sub

        Private Sub btnApply_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnApply.Click
            RaiseEvent ButtonApplyClick(Me, e)
        End Sub

        Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHelp.Click
            RaiseEvent ButtonHelpClick(Me, e)
        End Sub

        Private Sub navigazione_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFirst.Click, btnPrevious.Click, btnNext.Click, btnLast.Click
            ' With no PerformScroll handler assigned, navigation clicks are ignored.
            If PerformScroll Is Nothing Then Exit Sub
            ' Last is the default because btnLast is the only sender not tested below.
            Dim tipo As PerformScrollType = PerformScrollType.Last
            If sender Is btnFirst Then
                tipo = PerformScrollType.First
            ElseIf sender Is btnPrevious Then
                tipo = PerformScrollType.Previous
            ElseIf sender Is btnNext Then
                tipo = PerformScrollType.Next
            End If
            ' The handler runs synchronously on the UI thread that raised the click.
            PerformScroll.Invoke(tipo)
        End Sub
#End Region

    End Class

End Namespace
