Imports System.Xml.Serialization

Namespace Mapping

    ''' <summary>
    ''' Un capo di una mappatura: una variabile di campo, una variabile slave Modbus o un campo di
    ''' database. MappedVar è l'altro capo, a cui vanno i valori.
    ''' </summary>
    Public MustInherit Class Map

        Protected Sub New()
        End Sub

        ''' <summary>
        ''' Percorso della variabile (connessione, dispositivo, variabile, ...).
        ''' </summary>
        Public MustOverride ReadOnly Property Parameters() As List(Of String)
        Public MustOverride Sub Write(ByVal o As Object)
        Public MustOverride ReadOnly Property IsWritable() As Boolean
        Public MustOverride Function GetValue() As Object
        Public MustOverride Function GetQuality() As Quality
        Public MustOverride Function GetValueToString() As String

        ''' <summary>
        ''' L'altro capo della mappatura; non serializzato perché i collegamenti sono circolari.
        ''' </summary>
        <XmlIgnore()>
        Public Property MappedVar As Map

        Public ReadOnly Property ParametersToString As String
            Get
                Return String.Join(".", Parameters)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Qualità del valore di una mappa.
    ''' </summary>
    Public Enum Quality
        Good = 0
        Bad = 1
        Invalid = 2
    End Enum

    Public Delegate Sub MapSelected(ByVal map As Map, ByVal interactive As Boolean)
    Public Delegate Sub MapResetSelection()

End Namespace
