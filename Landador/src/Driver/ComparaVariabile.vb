' Compares Variabile objects for list sorting by a column chosen through OrdinaPer, with up to one
' earlier column used to break ties. The comparer remembers three columns: the current one and two
' previous ones, each with its own direction. Choosing the current column again toggles its
' direction, while choosing a new column pushes the history back one step. Compare uses the
' current column first and, when that ties, consults exactly one earlier column. The shared
' Default instance carries this state for every caller.
Namespace Driver
  Friend Class ComparaVariabile
    Implements IComparer(Of Variabile)

    ''' <summary>
    ''' History starts as Name ascending at every level, so no tie-breaking occurs until a different
    ''' column is chosen.
    ''' </summary>
    Private mAscendente As Boolean = True
    Private mTipoOrdinamento As TipoComparazione = TipoComparazione.Name
    Private mTipoOrdinamentoPrecedente As TipoComparazione = TipoComparazione.Name
    Private mTipoOrdinamentoPrecedente2 As TipoComparazione = TipoComparazione.Name
    Private mAscendentePrecedente As Boolean = True
    Private mAscendentePrecedente2 As Boolean = True

    ''' <summary>
    ''' One mutable instance: an OrdinaPer call through Default changes the ordering seen by every
    ''' other user of Default.
    ''' </summary>
    Public Shared ReadOnly [Default] As New ComparaVariabile()
    Public ReadOnly Property IsAscending() As Boolean
      Get
        Return mAscendente
      End Get
    End Property

    Enum TipoComparazione
      Name
      Tipo
      TipoDati
      Sottoscritta
      Attiva
      Indirizzo
      Key
      Description
      RefreshTime
      CurrentRefreshTime
      Bit
      Status
      LastReadTime
      DeviceName
    End Enum

    ''' <summary>
    ''' Example: from the initial state, choosing Status gives Status ascending with Name ascending
    ''' as the previous column. Choosing Status again makes it descending. Choosing Bit then gives
    ''' Bit ascending, Status descending as the previous column and Name ascending as the one
    ''' before.
    ''' </summary>
    Public Sub OrdinaPer(ByVal tipoOrd As TipoComparazione)
      ' Key never flips direction and is always applied ascending. The history only shifts when
      ' Key is not already the current column.
      If tipoOrd = TipoComparazione.Key Then
        If mTipoOrdinamento <> TipoComparazione.Key Then
          mTipoOrdinamentoPrecedente2 = mTipoOrdinamentoPrecedente
          mAscendentePrecedente2 = mAscendentePrecedente
          mTipoOrdinamentoPrecedente = mTipoOrdinamento
          mAscendentePrecedente = mAscendente
          mAscendente = True
          mTipoOrdinamento = tipoOrd
        End If
      Else

        ' Re-selecting the active column only flips its direction; the history is left unchanged.
        If mTipoOrdinamento = tipoOrd Then
          Me.mAscendente = Not (mAscendente)
        Else
          ' A new column keeps the direction mAscendente already had, so it may start out
          ' descending.
          mTipoOrdinamentoPrecedente2 = mTipoOrdinamentoPrecedente
          mAscendentePrecedente2 = mAscendentePrecedente
          mTipoOrdinamentoPrecedente = mTipoOrdinamento
          mAscendentePrecedente = mAscendente
          mTipoOrdinamento = tipoOrd
        End If
      End If
    End Sub

    ''' <summary>
    ''' Ties on the current column are broken by the previous column when it differs. When the
    ''' previous column equals the current one, ties are broken by the one before it. Only one
    ''' fallback level is ever applied, and each level uses its own stored direction.
    ''' </summary>
    Public Function Compare(ByVal first As Variabile, ByVal second As Variabile) As Integer Implements IComparer(Of Variabile).Compare
      Dim ProvComp As Integer
      Select Case mTipoOrdinamento
        Case TipoComparazione.Key
          ProvComp = first.Key.CompareTo(second.Key)
        Case TipoComparazione.Name
          ProvComp = first.Name.CompareTo(second.Name)
        Case TipoComparazione.Description
          ProvComp = first.Description.CompareTo(second.Description)
        Case TipoComparazione.Tipo
          ProvComp = first.Tipo.CompareTo(second.Tipo)
        Case TipoComparazione.TipoDati
          ProvComp = first.TipoDati.CompareTo(second.TipoDati)
        Case TipoComparazione.Sottoscritta
          ProvComp = first.Subscribed.CompareTo(second.Subscribed)
        Case TipoComparazione.Attiva
          ProvComp = first.Attivo.CompareTo(second.Attivo)
        Case TipoComparazione.Indirizzo
          ProvComp = first.IndirizzoCompare.CompareTo(second.IndirizzoCompare)
        Case TipoComparazione.CurrentRefreshTime
          ProvComp = first.CurrentRefreshTime.CompareTo(second.CurrentRefreshTime)
        Case TipoComparazione.RefreshTime
          ProvComp = first.RefreshTime.CompareTo(second.RefreshTime)
        Case TipoComparazione.Bit
          ProvComp = first.Bit.CompareTo(second.Bit)
        Case TipoComparazione.Status
          ProvComp = first.Status.CompareTo(second.Status)
        Case TipoComparazione.LastReadTime
          ProvComp = first.LastReadTime.CompareTo(second.LastReadTime)
        Case TipoComparazione.DeviceName
          ' When either variable has no device, ProvComp stays 0 and the pair counts as equal on
          ' this column.
          If first.Dispositivo IsNot Nothing AndAlso second.Dispositivo IsNot Nothing Then
            ProvComp = first.Dispositivo.Name.CompareTo(second.Dispositivo.Name)
          End If
      End Select

      ' If this fallback also ties, 0 is returned without consulting mTipoOrdinamentoPrecedente2.
      If ProvComp = 0 AndAlso Me.mTipoOrdinamento <> Me.mTipoOrdinamentoPrecedente Then
        ''  0 se uguali
        Select Case Me.mTipoOrdinamentoPrecedente
          Case TipoComparazione.Key
            ProvComp = first.Key.CompareTo(second.Key)
          Case TipoComparazione.Name
            ProvComp = first.Name.CompareTo(second.Name)
          Case TipoComparazione.Description
            ProvComp = first.Description.CompareTo(second.Description)
          Case TipoComparazione.Tipo
            ProvComp = first.Tipo.CompareTo(second.Tipo)
          Case TipoComparazione.TipoDati
            ProvComp = first.TipoDati.CompareTo(second.TipoDati)
          Case TipoComparazione.Sottoscritta
            ProvComp = first.Subscribed.CompareTo(second.Subscribed)
          Case TipoComparazione.Attiva
            ProvComp = first.Attivo.CompareTo(second.Attivo)
          Case TipoComparazione.Indirizzo
            ProvComp = first.IndirizzoCompare.CompareTo(second.IndirizzoCompare)
          Case TipoComparazione.CurrentRefreshTime
            ProvComp = first.CurrentRefreshTime.CompareTo(second.CurrentRefreshTime)
          Case TipoComparazione.RefreshTime
            ProvComp = first.RefreshTime.CompareTo(second.RefreshTime)
          Case TipoComparazione.Bit
            ProvComp = first.Bit.CompareTo(second.Bit)
          Case TipoComparazione.Status
            ProvComp = first.Status.CompareTo(second.Status)
          Case TipoComparazione.LastReadTime
            ProvComp = first.LastReadTime.CompareTo(second.LastReadTime)
          Case TipoComparazione.DeviceName
            If first.Dispositivo IsNot Nothing AndAlso second.Dispositivo IsNot Nothing Then
              ProvComp = first.Dispositivo.Name.CompareTo(second.Dispositivo.Name)
            End If
        End Select
        If mAscendentePrecedente Then
          Return ProvComp
        Else
          ' Equivalent to negation, e.g. 1 - 2*1 = -1, which reverses the order for a descending
          ' column.
          Return ProvComp - 2 * ProvComp
        End If
      ElseIf ProvComp = 0 AndAlso Me.mTipoOrdinamentoPrecedente <> Me.mTipoOrdinamentoPrecedente2 Then
        Select Case Me.mTipoOrdinamentoPrecedente2
          Case TipoComparazione.Key
            ProvComp = first.Key.CompareTo(second.Key)
          Case TipoComparazione.Name
            ProvComp = first.Name.CompareTo(second.Name)
          Case TipoComparazione.Description
            ProvComp = first.Description.CompareTo(second.Description)
          Case TipoComparazione.Tipo
            ProvComp = first.Tipo.CompareTo(second.Tipo)
          Case TipoComparazione.TipoDati
            ProvComp = first.TipoDati.CompareTo(second.TipoDati)
          Case TipoComparazione.Sottoscritta
            ProvComp = first.Subscribed.CompareTo(second.Subscribed)
          Case TipoComparazione.Attiva
            ProvComp = first.Attivo.CompareTo(second.Attivo)
          Case TipoComparazione.Indirizzo
            ProvComp = first.IndirizzoCompare.CompareTo(second.IndirizzoCompare)
          Case TipoComparazione.CurrentRefreshTime
            ProvComp = first.CurrentRefreshTime.CompareTo(second.CurrentRefreshTime)
          Case TipoComparazione.RefreshTime
            ProvComp = first.RefreshTime.CompareTo(second.RefreshTime)
          Case TipoComparazione.Bit
            ProvComp = first.Bit.CompareTo(second.Bit)
          Case TipoComparazione.Status
            ProvComp = first.Status.CompareTo(second.Status)
          Case TipoComparazione.LastReadTime
            ProvComp = first.LastReadTime.CompareTo(second.LastReadTime)
          Case TipoComparazione.DeviceName
            If first.Dispositivo IsNot Nothing AndAlso second.Dispositivo IsNot Nothing Then
              ProvComp = first.Dispositivo.Name.CompareTo(second.Dispositivo.Name)
            End If
        End Select
        If mAscendentePrecedente2 Then
          Return ProvComp
        Else
          Return ProvComp - 2 * ProvComp
        End If
      Else
        ' A non-zero primary result, or a tie with no usable fallback, ends up here and uses the
        ' current direction.
        If mAscendente Then
          Return ProvComp
        Else
          Return ProvComp - 2 * ProvComp
        End If
      End If
    End Function
  End Class
End Namespace
