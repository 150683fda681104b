Imports System.ComponentModel

Namespace Controlli

    ''' <summary>
    ''' Set di icone condiviso dell'applicazione. Assegna la sua ImageList ai controlli (SetImageList)
    ''' e l'immagine di una chiave alle voci di menu e toolbar (SetImageKeyTSI).
    ''' Le icone sono disegnate nel codice: cerchi colorati per gli stati, quadrati per le azioni.
    ''' </summary>
    Public Class IconImageList
        Inherits Component

#Region " Chiavi "
        ''' <summary>
        ''' mStati and mColoriStati are parallel arrays. The constructor reads both with the same
        ''' index, so the two must keep the same length and order: five keys, five colours.
        ''' </summary>
        Private Shared ReadOnly mStati As String() = {"Disconnesso", "Connesso", "Errore", "Indefinito", "LastKnowValue"}
        Private Shared ReadOnly mColoriStati As Color() = {Color.Gray, Color.LimeGreen, Color.Red, Color.Gold, Color.Orange}
        ''' <summary>
        ''' Each action key gets a square icon whose colour comes only from its position in this
        ''' array. Inserting or reordering keys changes the colours of every key after that point.
        ''' </summary>
        Private Shared ReadOnly mAzioni As String() = {
            "Nuovo", "Apri", "Salva", "SalvaConNome", "Importa", "Esporta", "Esci",
            "Taglia", "Copia", "Incolla", "Elimina", "Proprieta",
            "Connessione", "Dispositivo", "Variabile", "Comando", "ModbusSlave", "Mapping", "Database", "MappingDatabase",
            "Opzioni", "OpzioniOPC", "ConfigServer", "TopMost", "Italiano", "Inglese",
            "Guida", "Aggiornamento", "Start", "Stop", "Su", "Giu", "Log", "Chiudi", "StringaConnessione",
            "Scaling", "Tabella", "Campo"}
#End Region

#Region " Variabili private "
        ''' <summary>
        ''' All icons are 16x16 with 32-bit colour, so the corners outside the shapes stay
        ''' transparent.
        ''' </summary>
        Private ReadOnly mImageList As New ImageList With {.ColorDepth = ColorDepth.Depth32Bit, .ImageSize = New Size(16, 16)}
        ''' <summary>
        ''' Stores the key given to each menu or toolbar item by SetImageKeyTSI, so GetImageKeyTSI
        ''' can return it later.
        ''' </summary>
        Private ReadOnly mChiaviTSI As New Dictionary(Of ToolStripItem, String)
#End Region

#Region " Costruttore "
        Public Sub New()
            ' State icons are added first, as circles, under their state names.
            For i As Integer = 0 To mStati.Length - 1
                mImageList.Images.Add(mStati(i), disegna(mColoriStati(i), True))
            Next
            For i As Integer = 0 To mAzioni.Length - 1
                ' Each channel is 40 plus a product modulo 180, so it always falls between 40 and
                ' 219. For i = 0, h = 1 gives R = 107, G = 171, B = 69. For h = 2 it gives R =
                ' 174, G = 122, B = 98.
                Dim h As Integer = i + 1
                mImageList.Images.Add(mAzioni(i), disegna(Color.FromArgb(40 + (h * 67) Mod 180, 40 + (h * 131) Mod 180, 40 + (h * 29) Mod 180), False))
            Next
        End Sub

        Private Shared Function disegna(ByVal colore As Color, ByVal cerchio As Boolean) As Bitmap
            Dim bmp As New Bitmap(16, 16)
            ' The outline pen uses a darker shade of the fill colour, taken from
            ' ControlPaint.Dark. This gives each shape a visible border.
            Using g As Graphics = Graphics.FromImage(bmp), b As New SolidBrush(colore), p As New Pen(ControlPaint.Dark(colore))
                If cerchio Then
                    ' A 12x12 shape at offset 2 leaves a 2-pixel margin. The outline reaches pixel
                    ' 14, still inside the 16-pixel bitmap.
                    g.FillEllipse(b, 2, 2, 12, 12)
                    g.DrawEllipse(p, 2, 2, 12, 12)
                Else
                    g.FillRectangle(b, 2, 2, 12, 12)
                    g.DrawRectangle(p, 2, 2, 12, 12)
                End If
            End Using
            Return bmp
        End Function
#End Region

#Region " Proprietà "
        Public ReadOnly Property ImageList As ImageList
            Get
                Return mImageList
            End Get
        End Property
#End Region

#Region " Extender "
        ''' <summary>
        ''' Con value True il controllo usa l'ImageList condivisa (le sue ImageKey vengono da qui).
        ''' </summary>
        Public Sub SetImageList(ByVal ctl As Control, ByVal value As Boolean)
            ' False does nothing at all. It does not remove an ImageList already assigned to the
            ' control.
            If Not value Then Exit Sub
            ' Only TreeView, TabControl, ButtonBase and ToolStrip are handled. Any other control
            ' type is silently ignored.
            If TypeOf ctl Is TreeView Then
                DirectCast(ctl, TreeView).ImageList = mImageList
            ElseIf TypeOf ctl Is TabControl Then
                DirectCast(ctl, TabControl).ImageList = mImageList
            ElseIf TypeOf ctl Is ButtonBase Then
                DirectCast(ctl, ButtonBase).ImageList = mImageList
            ElseIf TypeOf ctl Is ToolStrip Then
                DirectCast(ctl, ToolStrip).ImageList = mImageList
            End If
        End Sub

        ''' <summary>
        ''' Ricorda la chiave della voce e ne imposta l'immagine, cercata ora nella lista; una chiave
        ''' vuota o sconosciuta lascia l'immagine com'è.
        ''' </summary>
        Public Sub SetImageKeyTSI(ByVal item As ToolStripItem, ByVal key As String)
            If item Is Nothing Then Exit Sub
            ' The key is stored even when it is empty or not in the list, so GetImageKeyTSI
            ' returns exactly what was set.
            mChiaviTSI(item) = key
            If Not String.IsNullOrEmpty(key) AndAlso mImageList.Images.ContainsKey(key) Then
                item.Image = mImageList.Images(key)
            End If
        End Sub

        Public Function GetImageKeyTSI(ByVal item As ToolStripItem) As String
            Dim key As String = Nothing
            ' Returns Nothing for a null item or for an item never passed to SetImageKeyTSI.
            If item IsNot Nothing Then mChiaviTSI.TryGetValue(item, key)
            Return key
        End Function
#End Region

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' Controls given this ImageList through SetImageList still reference it after
            ' disposal.
            If disposing Then mImageList.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
