Imports System.Globalization
Imports System.Resources
Imports C1.Win.C1FlexGrid
Imports Landador.Controlli

''' <summary>
''' Checks the forms' resource files against the icon list, and against the grid columns, list
''' columns and styles that the code looks up.
''' </summary>
Public Class FormResourcesTests

    Private Shared Function testo(ByVal form As String, ByVal chiave As String, ByVal cultura As String) As String
        ' Reads one resource string for a form's base name from IconImageList's assembly, in the
        ' given culture.
        Return New ResourceManager(form, GetType(IconImageList).Assembly).GetString(chiave, New CultureInfo(cultura))
    End Function

    <Fact>
    Public Sub RisorseForm_OgniChiaveIconaEsisteNellImageList()
        Dim icone As New IconImageList
        Dim asm = GetType(IconImageList).Assembly
        ' Covers each manifest resource ending in .resources. Substring drops those 10 characters
        ' to get the ResourceManager base name.
        For Each nome As String In asm.GetManifestResourceNames().Where(Function(n) n.EndsWith(".resources"))
            ' Loads only the invariant set, without trying parent cultures.
            Dim rs As ResourceSet = New ResourceManager(nome.Substring(0, nome.Length - 10), asm).GetResourceSet(CultureInfo.InvariantCulture, True, False)
            For Each voce As DictionaryEntry In rs
                Dim k As String = CStr(voce.Key)
                ' Every ImageKey or ImageKeyTSI value must name an image in IconImageList. The
                ' message gives the resource, the key and the missing value.
                If k.EndsWith(".ImageKey") OrElse k.EndsWith(".ImageKeyTSI") Then
                    Assert.True(icone.ImageList.Images.ContainsKey(CStr(voce.Value)), nome & " " & k & " = " & CStr(voce.Value))
                End If
            Next
        Next
    End Sub

    <Fact>
    Public Sub RisorseForm_GriglieHannoLeColonneEGliStiliCheIlCodiceUsa()
        ' Form, griglia, colonne che il codice cerca per nome ("i=Nome": anche per indice), colonne che colora come modificabili.
        Dim attese = {
            ("Landador.Finestre.frmMain", "grdConnessioni", "0=Status,2=TipoConnessione", {6, 7}),
            ("Landador.Finestre.frmMain", "grdDisp", "0=Status", {2, 6, 7}),
            ("Landador.Finestre.frmMain", "grdVariabili", "0=Status,8=Indirizzo", {4, 12, 14}),
            ("Landador.Finestre.frmMain", "grdCommand", "Name,3=Indirizzo,Lunghezza,TipoToString,WriteOnFirstVar,SingleVarWrite", New Integer() {}),
            ("Landador.Database.Finestre.frmDatabaseMain", "grdConnessioni", "0=Status,Name,TipoConnessione,StringaConnessione,Enabled,Description", {4, 5}),
            ("Landador.Database.Finestre.frmDatabaseMain", "grdDisp", "0=Status,Name,Attivo,BidirectionalUpdate,SamplingUpdateTimeToString,OnChange,FallingEdge,Description", {2, 8}),
            ("Landador.Database.Finestre.frmDatabaseMain", "grdVariabili", "3=Lunghezza", {4})}
        ' Both cultures must keep the same column names, positions and editable columns.
        For Each cultura As String In {"it-IT", "en"}
            For Each a In attese
                Dim g As New C1FlexGrid With {.ColumnInfo = testo(a.Item1, a.Item2 & ".ColumnInfo", cultura)}
                For Each voce As String In a.Item3.Split(","c)
                    Dim p() As String = voce.Split("="c)
                    ' Looks up the column by name. With an "i=" prefix it must also be the same
                    ' object as the column at index i.
                    Dim c As Column = g.Cols(p.Last)
                    If p.Length = 2 Then Assert.Same(g.Cols(CInt(p(0))), c)
                Next
                ' The editable columns must be exactly the listed indices, in ascending order.
                Assert.Equal(a.Item4, Enumerable.Range(0, g.Cols.Count).Where(Function(i) g.Cols(i).AllowEditing).ToArray)
            Next
            ' In both cultures, the command form's variable list must bind these columns to the
            ' data fields the code reads.
            Dim lst As New C1.Win.C1List.C1List With {.PropBag = testo("Landador.Finestre.frmCommands", "lstVariabili.PropBag", cultura)}
            Assert.Equal("TipoToString", lst.Columns("Tipo").DataField)
            Assert.Equal("Indirizzo,Name,TipoDatiToString,Description",
                         String.Join(",", {0, 1, 3, 4}.Select(Function(i) lst.Columns(i).DataField)))
        Next
        ' The English ColumnInfo carries its own caption for column 2.
        Assert.Equal("Connection type", New C1FlexGrid With {.ColumnInfo = testo("Landador.Finestre.frmMain", "grdConnessioni.ColumnInfo", "en")}.Cols(2).Caption)
        Assert.NotNull(New C1FlexGrid With {.StyleInfo = testo("Landador.Database.DatabaseControl", "grd.StyleInfo", "it-IT")}.Styles("Var"))
        Assert.NotNull(New C1FlexGrid With {.StyleInfo = testo("Landador.Database.Finestre.frmDatabaseMain", "grdVariabili.StyleInfo", "it-IT")}.Styles("PrimaRiga"))
    End Sub

End Class
