' Declares the driver's variable abstraction, a factory delegate that builds a variable from an
' item string, and a legacy parent interface that writes internal variables.
Namespace Driver
    Public Delegate Function AddDynamicItemDelegate(ByVal item As String) As IVariable

    'Old object for retrocompatibility
    Public Interface IParentObject
        ReadOnly Property ItemID As String
        ''' <summary>
        ''' newVal is ByRef, so the implementer may replace the value that the caller passed.
        ''' </summary>
        Function WriteVarInternal(ByVal var As VarInternal, ByRef newVal As Object) As Boolean
    End Interface
	Public Interface IVariable
		ReadOnly Property IsWritable As Boolean
		ReadOnly Property TipoDatiToString As String

		Property Subscribed As Boolean
		Property Dynamic As Boolean
		Property Description As String
		''' <summary>
		''' Like WriteVarInternal, this takes the value ByRef and reports success as a Boolean.
		''' </summary>
		Function WriteValue(ByRef newValue As Object) As Boolean

		Event Updated(ByVal sender As Object, ByVal e As EventArgs)
	End Interface

End Namespace
