''' <summary>
''' Binds an argument to a PredicateWrapperDelegate, so List.FindAll can filter against it.
''' </summary>
Public Class PredicateWrapper(Of T, A)
    Private ReadOnly _argument As A
    Private ReadOnly _wrapperDelegate As PredicateWrapperDelegate(Of T, A)

    Public Sub New(ByVal argument As A, ByVal wrapperDelegate As PredicateWrapperDelegate(Of T, A))
        _argument = argument
        _wrapperDelegate = wrapperDelegate
    End Sub

    Private Function InnerPredicate(ByVal item As T) As Boolean
        ' The argument given to the constructor is passed as the second parameter on every call,
        ' so each item is tested against that same value.
        Return _wrapperDelegate(item, _argument)
    End Function

    Public Shared Widening Operator CType(ByVal wrapper As PredicateWrapper(Of T, A)) As Predicate(Of T)
        ' Widening lets a wrapper be passed straight to FindAll, and the delegate keeps a
        ' reference to this wrapper.
        Return New Predicate(Of T)(AddressOf wrapper.InnerPredicate)
    End Operator
End Class
