' Holds a driver project made of connections, Modbus slaves, a database project and two mapping
' lists. Each mapping pairs a driver variable with either a Modbus slave variable or a database
' variable. After a restore, CheckMappings turns each mapping's three-part name list into live
' objects and links the two sides to each other. It also rebuilds the lookup dictionaries, drops
' mappings whose ends cannot be found and prunes unmapped slave variables. ConnectAll opens driver
' connections, then slaves, then the database project, and DisconnectAll closes them in the
' reverse order.
Namespace Driver
Public Class Project
    Inherits Configurazione.UserSettingsBase
    Implements ModbusUI.IModbusSlaveProject, IDisposable

    ''' <summary>
    ''' The connection collection is given this project as its owner when it is created.
    ''' </summary>
    Private ReadOnly mConnessioni As New Connessioni(Me)

    Private mOpzioniProgetto As ProjectOptions

    ''' <summary>
    ''' Declared WithEvents so that mSlaves_Log receives the slaves' Log events.
    ''' </summary>
    Private WithEvents mSlaves As New Modbus.ModbusSlaves()
    Private ReadOnly mMBSlaveMappings As New List(Of Mapping.Mapping)
    ''' <summary>
    ''' Keyed by slave variable and rebuilt from scratch by checkMBSlaveMappings; DictionaryVars is
    ''' XmlIgnore, so this index is never saved and must be recomputed after loading.
    ''' </summary>
    Private ReadOnly mMBSlaveDictionaryVars As New Dictionary(Of Modbus.Variable, Mapping.Mapping)
    Private mDatabaseProject As Database.Driver.DatabaseProject = New Database.Driver.DatabaseProject
    Private ReadOnly mDatabaseMappings As New List(Of Mapping.Mapping)

    ''' <summary>
    ''' The setters of AppName, Version and DateTime discard the value, so reading them always gives
    ''' the current application data.
    ''' </summary>
    Public Property AppName As String
        Get
            Return Configurazione.App.Nome
        End Get
        Set(value As String)
        End Set
    End Property

    Public Property Version As String
        Get
            Return Configurazione.App.Versione
        End Get
        Set(value As String)
        End Set
    End Property

    Public Property DateTime As String
        Get
            ' Built from two separate reads of Now, joined with a space.
            Return Now.ToShortDateString() & " " & Now.ToShortTimeString()
        End Get
        Set(value As String)
        End Set
    End Property

    Public Property OpzioniProgetto As ProjectOptions
        Get
            ' Created lazily with Parent set to this project; a value given through the setter is
            ' stored exactly as passed.
            If mOpzioniProgetto Is Nothing Then
                mOpzioniProgetto = New ProjectOptions With {.Parent = Me}
            End If
            Return mOpzioniProgetto
        End Get
        Set(value As ProjectOptions)
            mOpzioniProgetto = value
        End Set
    End Property

    Public ReadOnly Property Connessioni As Connessioni
        Get
            Return mConnessioni
        End Get
    End Property

    Public Overloads Shared Function Restore(file As String) As Project
        ' CheckMappings runs right after loading, so the mappings are resolved and the
        ' dictionaries filled before the caller sees the project.
        Dim project = Configurazione.UserSettingsBase.Restore(Of Project)(file)
        project.CheckMappings()
        Return project
    End Function

    Public Overloads Shared Function Restore() As Project
        Return Restore(String.Empty)
    End Function

    Public Sub New()
        MyBase.New(False)
    End Sub

    Public Sub New(file As String)
        MyBase.New(file, False)

    End Sub

    Public Function GetConnessione(name As String) As Connessione
        ' Linear search on an exact name match that returns the first hit, or Nothing when no
        ' connection has that name.
        For Each connx As Connessione In mConnessioni
            If connx.Name = name Then
                Return connx
            End If
        Next
        Return Nothing
    End Function

    Public Function IsPresent(name As String) As Boolean
        For Each connx As Connessione In mConnessioni
            If connx.Name = name Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns name unchanged if it is free; otherwise it increments a trailing number or appends a
    ''' suffix until IsPresent reports the result as unused.
    ''' </summary>
    Public Function GetUniqueConnName(name As String) As String

        If IsPresent(name) = False Then
            Return name
        End If

        Dim regex As New Text.RegularExpressions.Regex("\d+$")
        Dim match As Text.RegularExpressions.Match = regex.Match(name)

        ' Only a trailing run of up to five digits is incremented, which keeps CInt in range. For
        ' "Dev07", the prefix is "Dev", the counter starts at 8 and the format is "00", so the
        ' first try is "Dev08". "Dev99" becomes "Dev100" because the format only sets a minimum
        ' width.
        If match.Success And match.Length < 6 Then
            Dim prefix = name.Substring(0, name.Length - match.Length)
            Dim idx = CInt(match.Value) + 1
            Dim format = New String("0"c, match.Length)
            Do
                If IsPresent(prefix & idx.ToString(format)) = False Then
                    Return prefix & idx.ToString(format)
                End If
                idx += 1
            Loop
        Else
            ' With no short trailing number, suffixes are tried in order: "Conn" gives "Conn_1",
            ' then "Conn_2", and so on.
            Dim idx As Integer = 1
            Do
                If IsPresent(name & "_" & idx) = False Then
                    Return name & "_" & idx
                End If
                idx += 1
            Loop
        End If
    End Function

    Public ReadOnly Property Slaves As Modbus.ModbusSlaves Implements ModbusUI.IModbusSlaveProject.Slaves
        Get
            Return mSlaves
        End Get
    End Property

    Public ReadOnly Property Mappings As List(Of Mapping.Mapping) Implements ModbusUI.IModbusSlaveProject.Mappings
        Get
            Return mMBSlaveMappings
        End Get
    End Property

    <Xml.Serialization.XmlIgnore> Public ReadOnly Property DictionaryVars As Dictionary(Of Modbus.Variable, Mapping.Mapping) Implements ModbusUI.IModbusSlaveProject.DictionaryVars
        Get
            Return mMBSlaveDictionaryVars
        End Get
    End Property

    Public Sub CheckMappings()
        checkMBSlaveMappings()
        checkDatabaseMappings()
    End Sub

    Private Sub checkMBSlaveMappings()
        ' Failed mappings are collected and removed after the loop, because removing from a list
        ' while For Each walks it throws.
        Dim lstmappingerrate As New List(Of Mapping.Mapping)
        mMBSlaveDictionaryVars.Clear()
        For Each mapp As Mapping.Mapping In mMBSlaveMappings
            Dim driverVar = getVar(mapp.ParametersMap1)
            If driverVar Is Nothing Then
                lstmappingerrate.Add(mapp)
                Continue For
            End If
            ' Map1 is set before the slave side is checked, so a mapping can fail after this
            ' point; it is still removed below.
            mapp.Map1 = New Mapping.ModbusMap(driverVar)

            Dim mbSlaveVar = getModbusSlaveVar(mapp.ParametersMap2)
            If mbSlaveVar Is Nothing Then
                lstmappingerrate.Add(mapp)
                Continue For
            End If
            mapp.Map2 = New Mapping.ModbusSlaveMap(mbSlaveVar)

            mapp.Map1.MappedVar = mapp.Map2
            mapp.Map2.MappedVar = mapp.Map1
            ' Dictionary.Add throws if two mappings resolve to the same slave variable.
            mMBSlaveDictionaryVars.Add(mbSlaveVar, mapp)
        Next
        For Each mapp In lstmappingerrate
            mMBSlaveMappings.Remove(mapp)
        Next
        ' Any slave variable that no surviving mapping refers to is deleted from its memory area.
        Dim lstVarToRemove As New List(Of Modbus.Variable)
        For Each sla As Modbus.ModbusSlave In mSlaves
            For Each ma As Modbus.MemoryArea In sla.MemoryAreas
                lstVarToRemove.Clear()
                For Each var As Modbus.Variable In ma.Variables
                    If mMBSlaveDictionaryVars.ContainsKey(var) = False Then
                        lstVarToRemove.Add(var)
                    End If
                Next
                ' Removal happens in a second pass, separate from the enumeration of ma.Variables.
                For Each var As Modbus.Variable In lstVarToRemove
                    ma.Variables.Remove(var)
                Next
                lstVarToRemove.Clear()
            Next
        Next
    End Sub

    Private Sub checkDatabaseMappings()
        Dim lstmappingerrate As New List(Of Mapping.Mapping)
        ' Follows the same pattern as the slave pass, but the index lives on the database project
        ' and no database variables are pruned.
        DatabaseProject.DictionaryVars.Clear()
        For Each mapp As Mapping.Mapping In mDatabaseMappings
            Dim driverVar = getVar(mapp.ParametersMap1)
            If driverVar Is Nothing Then
                lstmappingerrate.Add(mapp)
                Continue For
            End If
            mapp.Map1 = New Mapping.ModbusMap(driverVar)
            Dim dbVar = getDatabaseVar(mapp.ParametersMap2)
            If dbVar Is Nothing Then
                lstmappingerrate.Add(mapp)
                Continue For
            End If
            mapp.Map2 = New Mapping.DatabaseMap(dbVar)
            mapp.Map1.MappedVar = mapp.Map2
            mapp.Map2.MappedVar = mapp.Map1
            DatabaseProject.DictionaryVars.Add(dbVar, mapp)
        Next
        For Each mapp In lstmappingerrate
            mDatabaseMappings.Remove(mapp)
        Next
    End Sub

    ''' <summary>
    ''' Matches by reference identity. It relies on Map1 being a ModbusMap, which is what
    ''' CheckMappings assigns to every mapping it keeps.
    ''' </summary>
    Public Function GetMappings(variable As Variabile) As List(Of Mapping.Mapping)

        Dim lstMappings As New List(Of Mapping.Mapping)

        For Each mapp In mMBSlaveMappings
            If CType(mapp.Map1, Mapping.ModbusMap).Item Is variable Then
                lstMappings.Add(mapp)
            End If
        Next
        For Each mapp In mDatabaseMappings
            If CType(mapp.Map1, Mapping.ModbusMap).Item Is variable Then
                lstMappings.Add(mapp)
            End If
        Next

        Return lstMappings
    End Function

#Region "Applicazione dei Mappaggi"

    Private Function getVar(parameters As List(Of String)) As Variabile
        ' Expects exactly three names: connection, device and variable.
        If parameters.Count <> 3 Then
            Return Nothing
        End If
        Try
            ' If a lookup step returns Nothing, the next call throws; the Catch turns that, like
            ' any other exception, into Nothing, so the caller drops the mapping.
            Return GetConnessione(parameters(0)).GetDispositivo(parameters(1)).GetVariabile(parameters(2))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private Function getModbusSlaveVar(parameters As List(Of String)) As Modbus.Variable
        If parameters.Count <> 3 Then
            Return Nothing
        End If
        Try
            ' The three names are slave, memory area and slave variable, resolved through the
            ' slave collection's indexers.
            Return mSlaves(parameters(0)).MemoryAreas(parameters(1)).Variables.GetVariable(parameters(2))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private Function getDatabaseVar(parameters As List(Of String)) As Database.Driver.Variabile
        If parameters.Count <> 3 Then
            Return Nothing
        End If
        Try
            ' Uses the same three-level lookup as getVar, but against the database project's
            ' connections.
            Return mDatabaseProject.GetConnessione(parameters(0)).GetDispositivo(parameters(1)).GetVariabile(parameters(2))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

#End Region

#Region "Modbus Slaves"

    Private Sub mSlaves_Log(sender As Object, e As Log.LogEventArgs) Handles mSlaves.Log
        ' Forwards slave log messages to the application logger with a prefix and keeps their
        ' type.
        modMain.LandadorApplication.Logger.Write("Modbus Slave - " & e.Message, e.Type)
    End Sub

#End Region

#Region "Database Variables"

    Public Property DatabaseProject As Database.Driver.DatabaseProject
        Get
            Return mDatabaseProject
        End Get
        Set(value As Database.Driver.DatabaseProject)
            mDatabaseProject = value
        End Set
    End Property

    Public ReadOnly Property DatabaseMappings As List(Of Mapping.Mapping)
        Get
            Return mDatabaseMappings
        End Get
    End Property

#End Region

#Region "IDisposable Support"

    Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' A second call does nothing. With disposing False, the object is only marked as disposed.
        If Not Me.disposedValue Then
            If disposing Then
                ' Only connections, slaves and the Modbus slave mappings and their index are
                ' emptied; the database project and its mappings are left as they are.
                mConnessioni.RemoveAll()
                mSlaves.Clear()
                Mappings.Clear()
                mMBSlaveDictionaryVars.Clear()
            End If

        End If
        Me.disposedValue = True
    End Sub

    ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region "Azioni"
    Public Sub ConnectAll(Optional simulation As Boolean = False)
        If mConnessioni.Count = 0 Then
            ' Throws before anything is opened when the project has no connections.
            Throw New Exception(Risorse.TestiCommon.strConnessione1)
        End If
        For Each connx As Connessione In mConnessioni
            ' Driver connections are opened first, each with the simulation flag, and only then
            ' the slaves and the database project.
            connx.Connetti(simulation)
        Next
        mSlaves.ConnectAll()

        mDatabaseProject.ConnectAll()
    End Sub

    Public Sub DisconnectAll()
        ' Shutdown runs in the reverse order of ConnectAll: database first, then slaves, then
        ' driver connections.
        mDatabaseProject.DisconnectAll()
        mSlaves.DisconnectAll()
        For Each connx As Connessione In mConnessioni
            connx.Disconnetti()
        Next
    End Sub


#End Region

End Class
End Namespace
