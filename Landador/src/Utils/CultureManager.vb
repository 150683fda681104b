Imports System.ComponentModel
Imports System.Globalization
Imports System.Reflection
Imports System.Resources
Imports System.Threading

Namespace Utils

    ''' <summary>
    ''' Componente che, al cambio della cultura dell'interfaccia, riapplica al controllo gestito
    ''' (la form) i testi localizzati del suo ComponentResourceManager.
    ''' </summary>
    Public Class CultureManager
        Inherits Component

        ''' <summary>
        ''' Weak references keep this shared registry from holding forms alive; all instances share
        ''' one list, guarded by SyncLock on the list itself.
        ''' </summary>
        Private Shared ReadOnly mIstanze As New List(Of WeakReference(Of CultureManager))
        ''' <summary>
        ''' Proprietà della form che il cambio lingua non tocca, così resta dove l'utente l'ha messa.
        ''' </summary>
        Private Shared ReadOnly mProprietàForm As String() = {"Location", "Size", "ClientSize", "WindowState", "StartPosition"}

        ''' <summary>
        ''' Matched by property name alone, for every object of the form.
        ''' </summary>
        Private ReadOnly mExcludeProperties As New List(Of String)
        Private mManagedControl As Control

        Public Sub New(ByVal container As IContainer)
            ' Adding to the container ties this component's Dispose to the form's components, and
            ' Dispose removes it from the registry.
            container.Add(Me)
            SyncLock mIstanze
                mIstanze.Add(New WeakReference(Of CultureManager)(Me))
            End SyncLock
        End Sub

#Region " Proprietà "
        ''' <summary>
        ''' Nomi di proprietà da non riapplicare (es. ColumnInfo delle griglie).
        ''' </summary>
        Public ReadOnly Property ExcludeProperties As List(Of String)
            Get
                Return mExcludeProperties
            End Get
        End Property

        Public Property ManagedControl As Control
            Get
                Return mManagedControl
            End Get
            Set(value As Control)
                mManagedControl = value
            End Set
        End Property

        ''' <summary>
        ''' Cultura dell'interfaccia: impostarla cambia quella del thread e rilocalizza tutte le
        ''' form gestite.
        ''' </summary>
        Public Shared Property ApplicationUICulture As CultureInfo
            Get
                ' Reads the calling thread's UI culture, so another thread can return a different
                ' value.
                Return Thread.CurrentThread.CurrentUICulture
            End Get
            Set(value As CultureInfo)
                Thread.CurrentThread.CurrentUICulture = value
                ' Anche come predefinita: impostata dentro un metodo Async, la cultura del thread
                ' torna quella di prima al primo Await.
                CultureInfo.DefaultThreadCurrentUICulture = value
                ' Live managers are copied out under the lock and localized after it, so form
                ' updates never run while the lock is held.
                Dim vivi As New List(Of CultureManager)
                SyncLock mIstanze
                    ' Drops entries whose target has been collected.
                    mIstanze.RemoveAll(Function(w) Not w.TryGetTarget(Nothing))
                    For Each w In mIstanze
                        Dim cm As CultureManager = Nothing
                        If w.TryGetTarget(cm) Then vivi.Add(cm)
                    Next
                End SyncLock
                For Each cm In vivi
                    cm.applicaCultura(value)
                Next
            End Set
        End Property
#End Region

#Region " Localizzazione "
        Private Sub applicaCultura(ByVal cultura As CultureInfo)
            ' Skips managers with no control yet, or whose form is already disposed.
            If mManagedControl Is Nothing OrElse mManagedControl.IsDisposed Then Exit Sub

            ' Valori dalla cultura neutra alla più specifica: le specifiche prevalgono.
            Dim rm As New ComponentResourceManager(mManagedControl.GetType())
            ' For it-IT the chain becomes invariant, it, it-IT: each step inserts at the front and
            ' stops after the invariant culture, whose Parent is itself.
            Dim catena As New List(Of CultureInfo)
            Dim c As CultureInfo = cultura
            Do
                catena.Insert(0, c)
                If c.Equals(CultureInfo.InvariantCulture) Then Exit Do
                c = c.Parent
            Loop
            ' Later sets overwrite earlier keys, so the most specific culture wins; keys come out
            ' in ordinal order.
            Dim valori As New SortedDictionary(Of String, Object)(StringComparer.Ordinal)
            For Each c In catena
                Dim rs As ResourceSet
                Try
                    ' tryParents is False because the chain already handles fallback; each
                    ' culture's set is read on its own.
                    rs = rm.GetResourceSet(c, True, False)
                Catch ex As MissingManifestResourceException
                    rs = Nothing
                End Try
                ' A culture with no resources adds nothing.
                If rs Is Nothing Then Continue For
                For Each voce As DictionaryEntry In rs
                    valori(CStr(voce.Key)) = voce.Value
                Next
            Next

            mManagedControl.SuspendLayout()
            Try
                For Each voce In valori
                    ' A key such as "button1.Text" splits at the last dot into object and
                    ' property; keys with no dot, or with a dot at position 0, are skipped.
                    Dim p As Integer = voce.Key.LastIndexOf("."c)
                    If p <= 0 Then Continue For
                    Dim nome As String = voce.Key.Substring(0, p)
                    Dim proprietà As String = voce.Key.Substring(p + 1)
                    If mExcludeProperties.Contains(proprietà) Then Continue For
                    ' Position and size entries of the form are skipped so a language change does
                    ' not move or resize the window.
                    If nome = "$this" AndAlso mProprietàForm.Contains(proprietà) Then Continue For
                    ' An unknown name gives Nothing, which impostaProprietà ignores.
                    impostaProprietà(trovaOggetto(nome), proprietà, voce.Value)
                Next
            Finally
                ' ResumeLayout(True) runs the layout deferred since SuspendLayout, even when
                ' setting a property throws.
                mManagedControl.ResumeLayout(True)
            End Try
        End Sub

        ''' <summary>
        ''' Oggetto della form col nome del designer: la form stessa, un campo o una proprietà
        ''' WithEvents (campo "_nome").
        ''' </summary>
        Private Function trovaOggetto(ByVal nome As String) As Object
            ' "$this" is the designer's key for the form itself.
            If nome = "$this" Then Return mManagedControl
            Const FLAGS As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
            Dim t As Type = mManagedControl.GetType()
            Do While t IsNot Nothing
                ' DeclaredOnly plus the walk up BaseType also finds private fields of base forms,
                ' and the "_" name covers WithEvents backing fields.
                Dim f As FieldInfo = If(t.GetField(nome, FLAGS Or BindingFlags.DeclaredOnly), t.GetField("_" & nome, FLAGS Or BindingFlags.DeclaredOnly))
                ' A declared but unassigned field returns Nothing.
                If f IsNot Nothing Then Return f.GetValue(mManagedControl)
                t = t.BaseType
            Loop
            Return Nothing
        End Function

        Private Shared Sub impostaProprietà(ByVal oggetto As Object, ByVal nome As String, ByVal valore As Object)
            If oggetto Is Nothing Then Exit Sub
            ' TypeDescriptor exposes the same properties the designer serialized into the
            ' resources.
            Dim pd As PropertyDescriptor = TypeDescriptor.GetProperties(oggetto)(nome)
            If pd Is Nothing OrElse pd.IsReadOnly Then Exit Sub
            ' A value of the wrong type is skipped so SetValue does not throw; Nothing is passed
            ' through.
            If valore IsNot Nothing AndAlso Not pd.PropertyType.IsInstanceOfType(valore) Then Exit Sub
            pd.SetValue(oggetto, valore)
        End Sub
#End Region

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                SyncLock mIstanze
                    ' Removes this instance together with any collected entries.
                    mIstanze.RemoveAll(Function(w)
                                           Dim cm As CultureManager = Nothing
                                           Return Not w.TryGetTarget(cm) OrElse cm Is Me
                                       End Function)
                End SyncLock
            End If
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
