Namespace McLog

    ''' <summary>
    ''' Elenco a video delle righe scritte dal <see cref="Log"/>: data e ora, tipo, messaggio.
    ''' Tiene le ultime <see cref="MAX_RIGHE"/> righe; le righe da altri thread passano al thread
    ''' dell'interfaccia.
    ''' </summary>
    Public Class LoggerControl
        Inherits UserControl
        Implements ILogControl

        ''' <summary>
        ''' Cap on the rows kept: adding the 1001st line removes the oldest one.
        ''' </summary>
        Private Const MAX_RIGHE As Integer = 1000

        ''' <summary>
        ''' WithEvents lets the Handles clauses below attach the owner-draw handlers.
        ''' </summary>
        Friend WithEvents lvLog As ListView
        Private mHeaderBackColor As Color = SystemColors.Control
        ''' <summary>
        ''' Applied only when a line is added, so changing it affects later rows and leaves rows
        ''' already shown unchanged.
        ''' </summary>
        Private mDateTimeFormat As String = New Utility.DateTimeFormats().DateTimeMs

        Public Sub New()
            lvLog = New ListView With {
                .Dock = DockStyle.Fill,
                .View = View.Details,
                .FullRowSelect = True,
                .HideSelection = False,
                .OwnerDraw = True}
            lvLog.Columns.Add(MLS.DataOra, 150)
            lvLog.Columns.Add(Risorse.TestiComuni.Tipo, 70)
            lvLog.Columns.Add(MLS.Messaggio, 600)
            Controls.Add(lvLog)
        End Sub

        Public Property DateTimeFormat As String
            Get
                Return mDateTimeFormat
            End Get
            Set(value As String)
                mDateTimeFormat = value
            End Set
        End Property

#Region " ILogControl "
        ''' <summary>
        ''' Read: the widths in column order (date/time, type, message). Write: values are matched
        ''' by position and extra values are ignored, so {120, 60} on three columns sets the first
        ''' two and leaves the message width unchanged.
        ''' </summary>
        Public Property ColumnsWidth As List(Of Integer) Implements ILogControl.ColumnsWidth
            Get
                Return lvLog.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Width).ToList()
            End Get
            Set(value As List(Of Integer))
                For n As Integer = 0 To Math.Min(value.Count, lvLog.Columns.Count) - 1
                    lvLog.Columns(n).Width = value(n)
                Next
            End Set
        End Property

        Public WriteOnly Property HeaderBackColor As Color Implements ILogControl.HeaderBackColor
            Set(value As Color)
                mHeaderBackColor = value
                ' The headers are owner-drawn with this colour, so invalidating makes them repaint
                ' with it at once.
                lvLog.Invalidate()
            End Set
        End Property

        Public Sub AddLine(dataOra As DateTime, tipo As TipoLog, messaggio As String) Implements ILogControl.AddLine
            ' Lines that arrive after disposal are dropped rather than added to a disposed list.
            If IsDisposed Then Exit Sub
            ' Senza handle proprio (pannello mai mostrato) Mono non rimanda al thread della finestra: lo fa il form.
            Dim ui As Control = If(IsHandleCreated, Me, If(TopLevelControl, Me))
            If ui.InvokeRequired Then
                ' Re-enters this method on the UI thread. BeginInvoke does not wait, so the thread
                ' that writes the log is not held up by the interface.
                ui.BeginInvoke(New Action(Of DateTime, TipoLog, String)(AddressOf AddLine), dataOra, tipo, messaggio)
                Exit Sub
            End If
            ' The type column shows the enum name, for example "Error" or "Dati".
            Dim item As New ListViewItem(New String() {dataOra.ToString(mDateTimeFormat), tipo.ToString(), messaggio})
            If tipo = TipoLog.Error OrElse tipo = TipoLog.Exception Then item.ForeColor = Color.Red
            ' Adding and trimming happen inside one BeginUpdate/EndUpdate, so the list repaints
            ' once per line rather than once per change.
            lvLog.BeginUpdate()
            lvLog.Items.Add(item)
            ' A loop rather than a single removal brings the count back to MAX_RIGHE even if the
            ' list was already above it.
            Do While lvLog.Items.Count > MAX_RIGHE
                lvLog.Items.RemoveAt(0)
            Loop
            lvLog.EndUpdate()
            ' Scrolls so the newest row is visible.
            item.EnsureVisible()
        End Sub
#End Region

#Region " Disegno "
        Private Sub lvLog_DrawColumnHeader(sender As Object, e As DrawListViewColumnHeaderEventArgs) Handles lvLog.DrawColumnHeader
            Using b As New SolidBrush(mHeaderBackColor)
                e.Graphics.FillRectangle(b, e.Bounds)
            End Using
            TextRenderer.DrawText(e.Graphics, e.Header.Text, lvLog.Font, e.Bounds, lvLog.ForeColor,
                                  TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
        End Sub

        Private Sub lvLog_DrawItem(sender As Object, e As DrawListViewItemEventArgs) Handles lvLog.DrawItem
            ' With OwnerDraw on, rows are drawn only because DrawDefault is set here and in the
            ' sub-item handler; only the headers get custom drawing.
            e.DrawDefault = True
        End Sub

        Private Sub lvLog_DrawSubItem(sender As Object, e As DrawListViewSubItemEventArgs) Handles lvLog.DrawSubItem
            e.DrawDefault = True
        End Sub
#End Region

    End Class

End Namespace
