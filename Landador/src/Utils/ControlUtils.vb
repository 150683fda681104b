Namespace Utils

    ''' <summary>
    ''' Caricamento delle combo dalle tabelle di configurazione.
    ''' </summary>
    Public NotInheritable Class ControlUtils

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Lega la combo alla tabella: colonna 0 = valore (ID), colonna 1 = testo.
        ''' </summary>
        Public Shared Sub SetDataSourceCombo(ByVal cmb As ComboBox, ByVal table As DataTable)
            cmb.DataSource = Nothing
            cmb.DisplayMember = table.Columns(1).ColumnName
            cmb.ValueMember = table.Columns(0).ColumnName
            cmb.DataSource = table
        End Sub

        ''' <summary>
        ''' Riempie la combo con i testi (colonna 1) delle righe, nell'ordine della tabella.
        ''' </summary>
        Public Shared Sub LoadComboBox(ByVal cmb As ComboBox, ByVal table As DataTable)
            cmb.Items.Clear()
            For Each r As DataRow In table.Rows
                cmb.Items.Add(CStr(r(1)))
            Next
        End Sub

        Public Shared Sub LoadComboBox(ByVal cmb As ComboBox, ByVal items As String())
            cmb.Items.Clear()
            cmb.Items.AddRange(items)
        End Sub

    End Class

End Namespace
