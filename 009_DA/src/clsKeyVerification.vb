''' <summary>
''' Declares four functions imported from the native library dnlib32.dll, exposed as shared members
''' of this class; they take string and integer arguments and return a string or an integer.
''' </summary>
Public Class clsKeyVerification

    Public Declare Function gcu Lib "dnlib32.dll" (ByVal par1 As String, ByVal par2 As String, ByVal par3 As String, ByVal par4 As String, ByVal par5 As String) As String
    Public Declare Function gcd Lib "dnlib32.dll" (ByVal key1 As String, ByVal HDId As String) As String
    Public Declare Function gpr Lib "dnlib32.dll" (ByVal key1 As String, ByVal HDId As String, ByVal key2 As String, ByVal parNum As Integer) As String
    Public Declare Function gpo Lib "dnlib32.dll" (ByVal key1 As String, ByVal parValue As String, ByVal parNum As Integer) As Integer

End Class
