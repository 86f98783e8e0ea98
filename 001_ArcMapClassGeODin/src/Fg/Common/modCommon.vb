Option Strict On
Option Explicit On

Imports System.Security.Cryptography
Imports System.Text

Namespace Fg.Common
Module modCommon
    ''' <summary>
    ''' Hashes the UTF-8 bytes and returns 32 lowercase hex characters. "x2" pads each byte to two
    ''' digits, e.g. 10 gives "0a".
    ''' </summary>
    Public Function GetMd5Hash(ByVal input As String) As String

        ' Create a new instance of the MD5CryptoServiceProvider object.
        Dim md5Hasher As MD5 = MD5.Create()

        ' Convert the input string to a byte array and compute the hash.
        Dim data As Byte() = md5Hasher.ComputeHash(Encoding.UTF8.GetBytes(input))

        ' Create a new Stringbuilder to collect the bytes
        ' and create a string.
        Dim sBuilder As New StringBuilder()

        ' Loop through each byte of the hashed data 
        ' and format each one as a hexadecimal string.
        Dim i As Integer
        For i = 0 To data.Length - 1
            sBuilder.Append(data(i).ToString("x2"))
        Next i

        ' Return the hexadecimal string.
        Return sBuilder.ToString()

    End Function
    Public Function VerifyMd5Hash(ByVal input As String, ByVal hash As String) As Boolean
        ' Hash the input.
        Dim hashOfInput As String = GetMd5Hash(input)

        ' Create a StringComparer an compare the hashes.
        Dim comparer As StringComparer = StringComparer.OrdinalIgnoreCase

        ' Case-insensitive, so a hash stored in uppercase hex still matches.
        If 0 = comparer.Compare(hashOfInput, hash) Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Reverses the string one UTF-16 char at a time, e.g. "abc" gives "cba". An empty string gives
    ''' an empty string.
    ''' </summary>
    Public Function ReverseString(ByVal Value As String) As String

        Dim Result As New StringBuilder

        For intC As Integer = Value.Length - 1 To 0 Step -1
            Result.Append(Value.Chars(intC))
        Next

        Return Result.ToString

    End Function

End Module
End Namespace
