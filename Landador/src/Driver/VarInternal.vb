Imports System.Runtime.InteropServices
Imports System.Xml.Serialization
Imports Landador.Driver
Imports Landador.Extensions
Imports System.Timers
Imports Landador.OPCClass

Namespace Driver
''' <summary>
''' Holds its value in memory and delegates device writes to the parent object.
''' </summary>
Public Class VarInternal
    Implements IVariable

    Public Sub New(name As String, description As String, isWritable As Boolean,
                   initialValue As Object, parent As IParentObject)
        Me.New(name, description, isWritable, initialValue, parent, False)
    End Sub

    ''' <summary>
    ''' Stores parent without the type check applied by the Parent setter.
    ''' </summary>
    Public Sub New(name As String, description As String, isWritable As Boolean, initialValue As Object,  _
            parent As IParentObject, isRoot As Boolean)
        mName = name
        mDescription = description
        mValue = initialValue
        mIsWritable = isWritable
        mParent = parent
        mIsRoot = isRoot

    End Sub

    ''' <summary>
    ''' Declared without Overrides, so it shadows Object.ToString. Only calls through a VarInternal
    ''' reference return ItemID.
    ''' </summary>
    Public Function ToString() As String
        Return ItemID
    End Function

#Region "Variabili d'istanza"
    Private ReadOnly mName As String
    ''' <summary>
    ''' Gets or Sets the Tag description
    ''' </summary>
    Private mDescription As String
    ''' <summary>
    ''' Gets or Sets the Tag Handle assigned by OPC Wrapper
    ''' </summary>
    Private mHandle As Integer
    ''' <summary>
    ''' Gets or Sets the Tag value
    ''' </summary>
    Private mValue As Object
    Private ReadOnly mIsWritable As Boolean
    Private mSottoscritta As Boolean
    Protected mDynamic As Boolean
    Private mParent As Object = Nothing
    Private ReadOnly mIsRoot As Boolean
#End Region


#Region "Events"

    Public Event Updated As IVariable.UpdatedEventHandler Implements IVariable.Updated

    Friend Sub OnUpdated()
        RaiseEvent Updated(Me, EventArgs.Empty)
    End Sub

#End Region

    ''' <summary>
    ''' Name of this variable
    ''' </summary>
    Public ReadOnly Property Name As String
        Get
            Return mName
        End Get
    End Property

    ''' <summary>
    ''' Description of this variable
    ''' </summary>
    Public Property Description As String Implements IVariable.Description
        Get
            Return mDescription
        End Get
        Set(value As String)
            mDescription = value
        End Set
    End Property
    ''' <summary>
    ''' server handle associates this variable to the opc protocol
    ''' </summary>
    Friend Property Handle As Integer

        Get
            Return mHandle
        End Get
        Set(Value As Integer)
            mHandle = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or Sets the actual Value of the variable
    ''' </summary>
    Public Property Value As Object
        Get
            Return mValue
        End Get
        Set(Value As Object)
            mValue = Value
            ' The tag table is updated only once a handle above zero is assigned. Updated fires on
            ' every set, even with an unchanged value, on the caller's thread.
            If Handle > 0 Then
                Landador.LandadorApplicationOpc.UpdateTag(Me, Quality.Good)
            End If
            OnUpdated()

        End Set
    End Property

    Public ReadOnly Property IsWritable As Boolean Implements IVariable.IsWritable
        Get
            Return mIsWritable
        End Get
    End Property

    ''' <summary>
    ''' itemID is the fully qualified name of the variable
    ''' </summary>
    Friend ReadOnly Property ItemID As String
        Get
            ' A root named "Plc1" gives "Plc1". A child "Temp" under a parent whose ItemID is
            ' "Plc1" gives "Plc1.Temp". An empty result means the path is not yet known.
            If mIsRoot Then
                Return mName
            ElseIf mParent Is Nothing Then
                Return String.Empty
            End If

            ' A parent that does not implement IParentObject throws InvalidCastException here.
            Dim parentObj As IParentObject = DirectCast(mParent, IParentObject)

            If parentObj.ItemID.IsEmptyOrWhiteSpace Then
                Return String.Empty
            Else
                Return parentObj.ItemID & "." & mName
            End If

        End Get
    End Property
    ''' <summary>
    ''' Gets or Sets the subscription state. If set to True, this variable will be sent to the OPC Server at next subscription update.
    ''' </summary>
    <XmlIgnore()>
    Public Property Subscribed As Boolean Implements IVariable.Subscribed
        Get
            ' Not serialized, so the flag is False after loading.
            Return mSottoscritta
        End Get
        Set(value As Boolean)
            mSottoscritta = value
        End Set
    End Property
    ''' <summary>
    ''' Always reports False and ignores writes.
    ''' </summary>
    <XmlIgnore()>
    Public Property Dynamic As Boolean Implements IVariable.Dynamic
        Get
            Return False
        End Get
        Set(value As Boolean)
        End Set
    End Property
    ''' <summary>
    ''' Data type of this variable as defined in ProtocolDataType.
    ''' </summary>
    Public ReadOnly Property Datatype As ProtocolDataType
        Get
            ' Derived from the runtime type of the current value, so it changes when Value
            ' receives a different type.
            Return Landador.modMain.LandadorApplication.GetDataType(mValue)
        End Get
    End Property


    Public ReadOnly Property TipoDatiToString() As String Implements IVariable.TipoDatiToString
        Get
            Dim varDataType As Risorse.ConstDS.VarDataTypeRow = modMain.LandadorApplication.Config.VarDataType.FindByID(CType(Datatype, Integer))
            ' An ID missing from the configuration table yields an empty string.
            If varDataType Is Nothing Then
                Return String.Empty
            Else
                Return varDataType.Desc
            End If
        End Get
    End Property

    ''' <summary>
    ''' Length of this variable
    ''' </summary>
    Public ReadOnly Property Length As Integer
        Get
            Return 1
        End Get
    End Property


    ''' <summary>
    ''' Parent controllore al quale appartiene la variabile "name"
    ''' </summary>
    Public ReadOnly Property Dispositivo() As Dispositivo
        Get
            ' Converted to Dispositivo on return, so a parent of another type fails the
            ' conversion.
            Return mParent
        End Get
    End Property


    <XmlIgnore()>
    Public Property Parent As Object
        Get
            Return mParent
        End Get
        Set(ByVal value As Object)
            ' Only a Dispositivo or Nothing is accepted; any other object throws.
            If value Is Nothing Then
                mParent = Nothing
            ElseIf TypeOf value Is Dispositivo Then
                mParent = CType(value, Dispositivo)
            Else
                Throw New Exception("Bad parent Object type")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Writes the variable's value to the device through the parent object.
    ''' </summary>
    ''' <param name="newValue">new value to be written</param>
    ''' <returns></returns>
    Friend Function WriteValue(ByRef newValue As Object) As Boolean 
        ' Without a parent nothing is written and False is returned.
        If mParent Is Nothing Then Return False

        'Varibile non può scrivere ma può scrivere solo il controllore
        Return DirectCast(mParent, IParentObject).WriteVarInternal(Me, newValue)
    End Function

    Private Function IVariable_WriteValue(ByRef newValue As Object) As Boolean Implements IVariable.WriteValue
        ' newValue passes ByRef, so a value changed by the parent reaches the original caller.
        Return WriteValue(newValue)
    End Function
End Class
End Namespace
