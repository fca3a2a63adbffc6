''' <summary>
''' Signature for a Boolean test of an item of type T against an argument of type A.
''' </summary>
Public Delegate Function PredicateWrapperDelegate(Of T, A)(item As T, argument As A) As Boolean
