' A dialog for creating or editing one database connection of the current project, which appears
' as a node in the owner form's tree view. toFrm copies a connection into the controls, and toConn
' or getNew copy the controls back. After each change, modifica recomputes validity and refreshes
' the navigation buttons. When the driver is running, only the active flag, watch time and
' description can be edited and saved. Page keys and the navigation bar move through the project's
' connections by index, applying pending edits first.
Imports Landador.Controlli
Imports Landador.Data
Imports Landador.Data.Connection
Imports Landador.Database.Driver
Imports Landador.Extensions
Imports Landador.McLog
Imports Landador.RegularExpressions
Imports Landador.Utils
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Database.Finestre
Public Class frmConnessioni

	Private ReadOnly Property LandadorApplication As IDatabaseApplication
		Get
			Return modMain.LandadorApplication
		End Get
	End Property
	Public ReadOnly Property Logger As Log
		Get
			Return LandadorApplication.Logger
		End Get
	End Property
	''' <summary>
	''' The owner is converted to IDatabaseMainForm, so the dialog has to be shown with an owner
	''' that implements it.
	''' </summary>
	Public ReadOnly Property MainForm As IDatabaseMainForm
		Get
			Return Owner
		End Get
	End Property

	Private mConnessione As Connessione
	Private mNodoConnessione As NodoConnessione
	Private mNuova As Boolean
	Private mModificato As Boolean
	Private mIsOK As Boolean
	''' <summary>
	''' Stays True during construction so that modifica ignores control events raised before the
	''' form is ready.
	''' </summary>
	Private mStartup As Boolean = True
	Private mDatabase As String
	Private mServer As String
	Private mConnessioneDB As Common.DbConnection
	Private mEP As New ErrorProvider

	Private mConnessioni As List(Of Connessione)

	''' <summary>
	''' Shared by all instances so the next dialog reopens where the last one closed; -1 means no
	''' dialog has closed yet.
	''' </summary>
	Private Shared mLeft As Integer = -1

	Private Shared mTop As Integer = -1

	Public Sub New(conn As NodoConnessione)
		' This call is required by the Windows Form Designer.
		InitializeComponent()
		mConnessioni = LandadorApplication.Project.Connessioni

		mNodoConnessione = conn
		If conn IsNot Nothing Then mConnessione = mNodoConnessione.Connessione
		mNuova = (conn Is Nothing)

		posizionaFinestra()

		' Add any initialization after the InitializeComponent() call.
		mStartup = False
	End Sub

	Public Sub New()
		Me.New(Nothing)
	End Sub

	Private Sub posizionaFinestra()
		' Only takes effect after frm_Closing has stored a position.
		If mLeft <> -1 OrElse mTop <> -1 Then
			StartPosition = FormStartPosition.Manual
			Me.Left = mLeft
			Me.Top = mTop
		End If
	End Sub

	Private Sub NavigationBar_ButtonHelpClick(sender As Object, e As EventArgs) Handles NavigationBar.ButtonHelpClick
		LandadorApplication.HTMLHelp.VisualizzaTopic(Me.Tag.ToString, Nothing)
	End Sub

	Private Sub NavigationBar_ButtonOkClick(sender As Object, e As EventArgs) Handles NavigationBar.ButtonOkClick
		' Edits that fail validation are not saved, but the dialog still returns OK.
		If mModificato AndAlso mIsOK Then applica()
		DialogResult = DialogResult.OK
		Close()
	End Sub

	Private Sub NavigationBar_ButtonApplyClick(sender As Object, e As EventArgs) Handles NavigationBar.ButtonApplyClick
		applica()
	End Sub

	Private Sub applica()
		With LandadorApplication
			' With the driver running, the name, type and connection string are locked, so only
			' the editable fields are written.
			If .DriverAvviato Then
				applicaDriverAvviato()
			Else
				If mNuova Then
					mConnessione = getNew()
					.Project.Connessioni.Add(mConnessione)
					mNodoConnessione = New NodoConnessione(Owner, mConnessione)
					With MainForm.GetTreeView
						.Nodes.Add(mNodoConnessione)
						.SelectedNode = mNodoConnessione
					End With
					' Cleared so that a later Apply updates this connection instead of adding a
					' duplicate.
					mNuova = False
				Else
					toConn()
				End If
			End If
			' Resets the modified flag and refreshes the buttons now that the edits are stored.
			modifica(False)
			.Modificato = True
			mNodoConnessione.UpdateName()
		End With
	End Sub

	Private Sub init()
		With NavigationBar
			Me.AcceptButton = .btnOK
			Me.CancelButton = .btnCancel
			' The navigation bar's First, Previous, Next and Last buttons are routed to
			' performScroll.
			.PerformScroll = AddressOf performScroll
		End With
	End Sub

	Private Sub rendering()
		' The owner's colour is copied only when it differs from the system default.
		If Owner.BackColor <> SystemColors.Control Then Me.BackColor = Owner.BackColor
	End Sub

	Private Sub frm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		Me.Icon = LandadorApplication.Icon
		init()
		rendering()

		' The combo is filled first because both cancella and toFrm set its selection.
		ControlUtils.SetDataSourceCombo(cmbDatabaseType, Config.TipoConnessione)
		If mNuova Then
			cancella()
		Else
			toFrm()
		End If
		txtNome.Select()

		With LandadorApplication
			' These are the same fields that applicaDriverAvviato leaves untouched.
			If .DriverAvviato Then
				txtNome.Enabled = False
				txtStringaConnessione.Enabled = False
				btnStringaConnessione.Enabled = False
				cmbDatabaseType.Enabled = False
			End If
		End With
	End Sub

	Private Sub textbox_Enter(sender As System.Object, e As System.EventArgs)
		selectText(sender)
	End Sub

	Private Sub frm_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
		mLeft = Me.Left
		mTop = Me.Top
	End Sub

	''' <summary>
	''' Defaults for a new connection: first database type, active, and a watch time of 30.
	''' </summary>
	Private Sub cancella()
		cmbDatabaseType.SelectedIndex = 0
		chkActive.Checked = True
		txtStringaConnessione.Text = String.Empty
		txtWatchTime.Value = 30
	End Sub

	Private Sub applicaDriverAvviato()
		With mConnessione
			.Enabled = chkActive.Checked
			.WatchTime = txtWatchTime.IntegerValue
			.Description = txtDescrizione.Text
		End With
	End Sub

	Private Sub toConn()
		With mConnessione
			.Name = txtNome.Text
			.Enabled = chkActive.Checked
			.TipoConnessione = cmbDatabaseType.SelectedValue
			.StringaConnessione = txtStringaConnessione.Text
			.WatchTime = txtWatchTime.IntegerValue
			.Description = txtDescrizione.Text
		End With
	End Sub

	Private Sub toFrm()
		With mConnessione
			txtNome.Text = .Name
			chkActive.Checked = .Enabled
			cmbDatabaseType.SelectedValue = .TipoConnessione
			txtStringaConnessione.Text = .StringaConnessione
			txtWatchTime.Value = .WatchTime
			txtDescrizione.Text = .Description
		End With
		' Freshly loaded values count as unmodified.
		modifica(False)
	End Sub

	Private Function getNew() As Connessione
		Return New Connessione With {
			.Name = txtNome.Text,
			.Enabled = chkActive.Checked,
			.TipoConnessione = cmbDatabaseType.SelectedValue,
			.StringaConnessione = txtStringaConnessione.Text,
			.WatchTime = txtWatchTime.IntegerValue,
			.Description = txtDescrizione.Text
		   }
	End Function

	''' <summary>
	''' A name is accepted when it passes its pattern, the connection string is not empty, and the
	''' name is not already in the project. For an existing connection, keeping its own name skips
	''' the duplicate check. For example, editing "A" and leaving it as "A" is valid, but renaming
	''' it to an existing "B" is not.
	''' </summary>
	Private Sub modifica(modificato As Boolean)
		If Not mStartup Then
			mModificato = modificato
			Dim lOK As Boolean = txtStringaConnessione.Text.Length > 0 AndAlso txtNome.IsValid
			If mNuova Then
				lOK = lOK AndAlso Not LandadorApplication.Project.IsPresent(txtNome.Text)
			Else
				If txtNome.Text <> mConnessione.Name Then lOK = lOK AndAlso Not LandadorApplication.Project.IsPresent(txtNome.Text)
			End If
			mIsOK = lOK
			NavigationBar.UpdateNavButtons(elementIndex, elementsCount, lOK, modificato)
		End If
	End Sub

	''' <summary>
	''' Name changes go through eventiValidating instead, which also updates the error icon.
	''' </summary>
	Private Sub controlChanged(sender As Object, e As EventArgs) Handles txtDescrizione.TextChanged, txtStringaConnessione.TextChanged, chkActive.CheckedChanged, txtWatchTime.ValueChanged
		modifica(True)
	End Sub

	Public ReadOnly Property NodoConnessione As NodoConnessione
		Get
			Return mNodoConnessione
		End Get
	End Property

	Private Sub cmbDatabaseType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDatabaseType.SelectedIndexChanged
		Dim lTipo As Driver.DatabaseTypes = cmbDatabaseType.SelectedValue
		' Switching back to the saved type restores its stored string; choosing any other type
		' clears the string.
		If mConnessione IsNot Nothing AndAlso lTipo = mConnessione.TipoConnessione Then
			txtStringaConnessione.Text = mConnessione.StringaConnessione
		Else
			txtStringaConnessione.Text = String.Empty
		End If
		modifica(True)
	End Sub

	Private Sub btnStringaConnessione_Click(sender As Object, e As EventArgs) Handles btnStringaConnessione.Click
		Dim lStringa As String = txtStringaConnessione.Text
		' The text is read back from lStringa after the call, so whatever the call stores there
		' replaces the textbox. Types not listed here leave the text unchanged.
		Select Case CType(cmbDatabaseType.SelectedValue, DatabaseTypes)
			Case DatabaseTypes.Access
				DataConnection.ConfigureConnectionString(DataSources.MSACCESS, lStringa)
			Case DatabaseTypes.MsSql
				DataConnection.ConfigureConnectionString(DataSources.MSSQL, lStringa)
			Case DatabaseTypes.MySql
				DataConnection.ConfigureConnectionString(DataSources.MYSQL, lStringa)
			Case DatabaseTypes.SQLite
				DataConnection.ConfigureConnectionString(DataSources.SQLITE, lStringa)
			Case DatabaseTypes.TextFile
				DataConnection.ConfigureConnectionString(DataSources.TEXTFILE, lStringa)
			Case DatabaseTypes.PostgreSQL
				DataConnection.ConfigureConnectionString(DataSources.POSTGRESQL, lStringa)
		End Select
		txtStringaConnessione.Text = lStringa
	End Sub

	''' <summary>
	''' Shows the pattern's error message next to the name box while the name is invalid, and clears
	''' it otherwise.
	''' </summary>
	Private Sub eventiValidating(sender As System.Object, e As System.EventArgs) Handles txtNome.TextChanged
		Dim lTextBox As RegExTextBox2 = TryCast(sender, RegExTextBox2)
		If lTextBox IsNot Nothing Then
			If lTextBox.IsValid Then
				mEP.SetError(lTextBox, String.Empty)
			Else
				mEP.SetError(lTextBox, lTextBox.GetErrorMessage)
			End If
		End If
		modifica(True)
	End Sub

	Private Sub selectText(c As Object)
		If c IsNot Nothing Then
			' Matches exact runtime types only, so subclasses other than RegExTextBox2 are not
			' selected.
			Select Case c.GetType
				Case GetType(TextBox), GetType(RegExTextBox2)
					CType(c, TextBox).SelectAll()
				Case GetType(NumericUpDown)
					With CType(c, NumericUpDown)
						.Select(0, .Text.Length)
					End With
			End Select
		End If
	End Sub

	Private ReadOnly Property elementsCount As Integer
		Get
			Return mConnessioni.Count
		End Get
	End Property
	Private ReadOnly Property elementIndex As Integer
		Get
			' Returns -1 for a new connection that has not yet been added to the project.
			Return mConnessioni.IndexOf(mConnessione)
		End Get
	End Property
	Private Sub frm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		' Paging is allowed only while the current values are valid. With 3 connections, PageDown
		' at index 2 does nothing, and PageUp at index 0 does nothing.
		If mIsOK Then
			If e.KeyCode = Keys.PageDown Then
				Dim lIndex As Integer = elementIndex
				If lIndex < elementsCount - 1 Then doScroll(lIndex + 1)
			ElseIf e.KeyCode = Keys.PageUp Then
				Dim lIndex As Integer = elementIndex
				If lIndex > 0 Then doScroll(lIndex - 1)
			End If
		End If
	End Sub

	Private Sub doScroll(index As Integer)
		' Pending edits are saved before the form switches to another connection.
		If mModificato Then applica()
		' Assumes that the tree's root nodes and the project's connection list are in the same
		' order.
		mNodoConnessione = mNodoConnessione.TreeView.Nodes(index)
		mConnessione = mConnessioni(index)
		toFrm()
		txtNome.Select()
	End Sub

	Private Sub performScroll(type As NavigationBar.PerformScrollType)
		Select Case type
			' No bounds check is made here; the target index comes straight from elementIndex and
			' elementsCount.
			Case NavigationBar.PerformScrollType.First : doScroll(0)
			Case NavigationBar.PerformScrollType.Next : doScroll(elementIndex + 1)
			Case NavigationBar.PerformScrollType.Previous : doScroll(elementIndex - 1)
			Case NavigationBar.PerformScrollType.Last : doScroll(elementsCount - 1)
		End Select
	End Sub
End Class
End Namespace
