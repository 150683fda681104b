Namespace Driver

    ''' <summary>
    ''' Project-wide options stored with the project. Every field has an initializer or the Boolean
    ''' default, so a new instance, or one loaded from XML missing some elements, starts with all
    ''' flags off and a 10 ms server rate.
    ''' </summary>
    Public Class ProjectOptions
        Dim mOPCServerRate As Integer = 10 'indica il time refresh del server OPC. Tag aggiornati ogni "mOPCServerRate" millisencondi
        Dim mUpdateValueOnlyOnChange As Boolean = False 'indica se aggiornare il valore solo al valore variato oppure comunque
        Dim mUpdateValueAfterWrite As Boolean = False
        Dim mRereadAfterWrite As Boolean = False
        Dim mCloseWithClientConnected As Boolean = False      'indica se si può chiudere Modnet2Modbus con applicativi esternni attivi
        Dim mAddressHexFormat As Boolean      'indica se interpretare gli address dei tag sempre in formato esadecimale
        'alpha - 4.54.2023.226
        Dim mAddressStartFromZero As Boolean   'uesto parametro indica se gli indirizzi partono da 0. In rari casi e per mantenere la compatibilità con versioni precedenti viene fissato a false.
        'fine - alpha - 4.54.2023.226

        Dim mParent As Project = Nothing
        ''' <summary>
        ''' Formato della data e delle ore
        ''' </summary>
        ''' <remarks></remarks>
        Dim mDateTimeFormat As Landador.Utility.DateTimeFormats = New Landador.Utility.DateTimeFormats

        ''' <summary>
        ''' Not serialized, so after loading it stays Nothing until the owning project assigns it.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()>
        Public Property Parent As Project
            Get
                Return mParent
            End Get
            Set(value As Project)
                mParent = value
            End Set
        End Property

        ''' <summary>
        ''' Milliseconds between OPC tag updates. There is no range check; the value is stored as
        ''' given.
        ''' </summary>
        Public Property OPCServerRate As Integer
            Get
                Return mOPCServerRate
            End Get
            Set(value As Integer)
                mOPCServerRate = value
            End Set
        End Property

        Public Property UpdateValueOnlyOnChange As Boolean
            Get
                Return mUpdateValueOnlyOnChange
            End Get
            Set(value As Boolean)
                mUpdateValueOnlyOnChange = value
            End Set
        End Property

        Public Property UpdateValueAfterWrite As Boolean
            Get
                Return mUpdateValueAfterWrite
            End Get
            Set(value As Boolean)
                mUpdateValueAfterWrite = value
            End Set
        End Property

        Public Property RereadAfterWrite As Boolean
            Get
                Return mRereadAfterWrite
            End Get
            Set(value As Boolean)
                mRereadAfterWrite = value
            End Set
        End Property
        ''' <summary>
        ''' indica se interpretare gli address dei tag sempre in formato esadecimale
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property AddressHexFormat As Boolean
            Get
                Return mAddressHexFormat
            End Get
            Set(value As Boolean)
                mAddressHexFormat = value
            End Set
        End Property

        ''' <summary>
        ''' indica se si può chiudere Modnet2Modbus con applicativi esternni attivi
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property CloseWithClientConnected As Boolean
            Get
                Return mCloseWithClientConnected
            End Get
            Set(value As Boolean)
                mCloseWithClientConnected = value
            End Set
        End Property

        'alpha - 4.54.2023.226
        ''' <summary>
        ''' Questo parametro indica se gli indirizzi partono da 0. In rari casi e per mantenere la compatibilità con versioni precedenti viene fissato a false.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property AddressStartFromZero As Boolean
            Get
                ' The field has no initializer, so it is False and addresses are not treated as
                ' starting at 0 unless the project sets it.
                Return mAddressStartFromZero
            End Get
            Set(value As Boolean)
                mAddressStartFromZero = value
            End Set
        End Property
        'fine - alpha - 4.54.2023.226

        ''' <summary>
        ''' Formato della data e delle ore
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DateTimeFormat As Landador.Utility.DateTimeFormats
            Get
                ' Created with the instance, so it is never Nothing unless a caller assigns
                ' Nothing.
                Return mDateTimeFormat
            End Get
            Set(value As Landador.Utility.DateTimeFormats)
                mDateTimeFormat = value
            End Set
        End Property

    End Class
End Namespace
