' Declares the main-form callbacks for refreshing a device node's variables and the grids, and for
' getting the tree view.
Imports System.Windows.Forms

Namespace Database

    Public Interface IDatabaseMainForm

        Sub VariablesUpdate(ByVal nodo As Finestre.NodoDispositivo)
        Sub AggiornaGrids(Optional ByVal forceUpdate As Boolean = False)
        Function GetTreeView() As TreeView

    End Interface

End Namespace
