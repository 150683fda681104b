Imports System.Xml.Serialization

Namespace Mapping

    ''' <summary>
    ''' Collegamento tra due mappe. Nel progetto si salvano solo i parametri; le mappe vengono
    ''' ricostruite da Project.CheckMappings dopo il caricamento.
    ''' </summary>
    Public Class Mapping

        Private mMap1 As Map
        Private mMap2 As Map
        Private mParametersMap1 As New List(Of String)
        Private mParametersMap2 As New List(Of String)

        Public Sub New()
        End Sub

        Public Sub New(ByVal map1 As Map, ByVal map2 As Map)
            Me.Map1 = map1
            Me.Map2 = map2
        End Sub

        ''' <summary>
        ''' Impostare una mappa la collega all'altra (MappedVar in entrambi i sensi); la mappa
        ''' sostituita resta senza MappedVar, così i suoi eventi non scrivono più.
        ''' </summary>
        <XmlIgnore()>
        Public Property Map1 As Map
            Get
                Return mMap1
            End Get
            Set(value As Map)
                If mMap1 IsNot Nothing AndAlso mMap1 IsNot value Then mMap1.MappedVar = Nothing
                mMap1 = value
                collega()
            End Set
        End Property

        <XmlIgnore()>
        Public Property Map2 As Map
            Get
                Return mMap2
            End Get
            Set(value As Map)
                If mMap2 IsNot Nothing AndAlso mMap2 IsNot value Then mMap2.MappedVar = Nothing
                mMap2 = value
                collega()
            End Set
        End Property

        ''' <summary>
        ''' Letti dalla mappa corrente quando c'è, così seguono variabili spostate o rinominate.
        ''' </summary>
        Public Property ParametersMap1 As List(Of String)
            Get
                If mMap1 IsNot Nothing AndAlso mMap1.Parameters.Count > 0 Then Return mMap1.Parameters
                Return mParametersMap1
            End Get
            Set(value As List(Of String))
                mParametersMap1 = value
            End Set
        End Property

        Public Property ParametersMap2 As List(Of String)
            Get
                If mMap2 IsNot Nothing AndAlso mMap2.Parameters.Count > 0 Then Return mMap2.Parameters
                Return mParametersMap2
            End Get
            Set(value As List(Of String))
                mParametersMap2 = value
            End Set
        End Property

        Private Sub collega()
            If mMap1 IsNot Nothing AndAlso mMap2 IsNot Nothing Then
                mMap1.MappedVar = mMap2
                mMap2.MappedVar = mMap1
            End If
        End Sub

    End Class

End Namespace
