' Converts between integer indexes and their text form for property editing, with -1 meaning no
' index and shown as "(none)". For valid indexes, ConvertFrom and ConvertTo reverse each other.
' Text that cannot be parsed also becomes -1.
Imports System.ComponentModel

Namespace MenuExtender
    Friend Class IndexConverter
        Inherits TypeConverter
        ''' <summary>
        ''' Accepting String lets typed text reach ConvertFrom.
        ''' </summary>
        Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            If sourceType Is GetType(String) Then
                Return True
            End If
            Return MyBase.CanConvertFrom(context, sourceType)
        End Function

        ' This version of the ConvertTo function 
        ' enables the string representation of the code. 
        Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
            If destinationType Is GetType(String) Then
                Return True
            End If
            Return MyBase.CanConvertTo(context, destinationType)

        End Function

        Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
            If TypeOf value Is String Then
                Dim s As String = CStr(value)
                Dim index As Integer = 0
                If Not value Is Nothing AndAlso s.Length > 0 AndAlso s <> "(none)" Then
                    Try
                        ' Convert.ToUInt16 only accepts 0 to 65535. "12" gives 12, while "-5",
                        ' "70000" or "abc" throw, and the Catch turns them into -1.
                        index = Fix(Convert.ToUInt16(s))
                    Catch
                        Return -1
                    End Try
                Else
                    Return -1
                End If
                Return index
            End If
            Return MyBase.ConvertFrom(context, culture, value)
        End Function

        Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            ' Only Integer values get the custom text, and everything else goes to the base
            ' converter. For example, 3 becomes "3", while -1 or -7 become "(none)".
            If destinationType Is GetType(String) AndAlso TypeOf value Is Integer Then
                If CInt(Fix(value)) > -1 Then
                    Return value.ToString()
                Else
                    Return "(none)"
                End If
            End If
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function

    End Class


End Namespace
