Imports System.Runtime.Serialization
Imports System.Reflection

''' <summary>
''' Resolves each serialized assembly and type name to a runtime Type, rewriting the
''' galreniaActivateItem name from this assembly before lookup, and yields Nothing when lookup
''' fails.
''' </summary>
Friend NotInheritable Class Version1ToVersion2DeserializationBinder
    Inherits SerializationBinder
    Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
        Dim retType As Type = Nothing
        Try
            Dim sharedAssemblyName As String = Assembly.GetExecutingAssembly().FullName
            Dim galreniaActivateItemName As String = GetType(galreniaActivateItem).FullName

            ' Only an exact match on both names is rewritten; every other name resolves unchanged.
            If assemblyName = sharedAssemblyName And typeName = galreniaActivateItemName Then
                typeName = typeName.Replace("Version1Type", "Version2Type")
            End If

            ' The following line of code returns the type. 
            retType = Type.GetType(String.Format("{0}, {1}", typeName, assemblyName))

            Return retType

        Catch ex As Exception
            ' If resolving throws, this returns Nothing.
            Return retType
        End Try
    End Function
End Class
