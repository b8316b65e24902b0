' Stand-in for the VelteVik framework: the helper functions that the Biz classes call.
Namespace VelteVik.Framework

    Public Module Func

        ''' <summary>Gives defaultValue for Nothing, DBNull and "", else the value itself.</summary>
        Public Function NVL(value As Object, defaultValue As Object) As Object
            If value Is Nothing OrElse TypeOf value Is DBNull OrElse "".Equals(value) Then Return defaultValue
            Return value
        End Function

    End Module

End Namespace
