' Input helpers for forms: numeric checks on text boxes, a depth order check, decimal formatting
' and a character whitelist.
Imports System.Text.RegularExpressions

Module modFrmData

    ''' <summary>
    ''' ATestString only decides whether to test; the box's own Text is checked and selected when
    ''' not numeric, and an empty ATestString skips everything.
    ''' </summary>
    Public Sub testNumeric(ByVal ATextBox As TextBox, ByVal ATestString As String)
        Dim mystring As String

        mystring = ATestString
        If mystring.Length > 0 Then

            mystring = ATextBox.Text


            If IsNumeric(mystring) = False Then
                ATextBox.SelectAll()
            End If
        End If
    End Sub
    Public Function Numeric(ByVal ATextBox As TextBox, ByVal ATestString As String) As Boolean
        Dim mystring As String
        Dim myboolean As Boolean

        myboolean = True
        mystring = ATestString
        If mystring.Length > 0 Then

            mystring = ATextBox.Text


            If IsNumeric(mystring) = False Then
                myboolean = False
            End If
        End If
        Return myboolean
    End Function
    ''' <summary>
    ''' Equal depths pass; only From above To fails, e.g. 2.5 to 2.0 gives False.
    ''' </summary>
    Public Function CheckDeph(ByVal ADephFrom As Decimal, ByVal ADephTo As Decimal) As Boolean
        Dim wBool As Boolean = True

        If ADephFrom > ADephTo Then
            wBool = False
        End If
        Return wBool
    End Function
    Public Sub FormatText(ByVal ATextBox As TextBox)
        Dim mystring As String
        Dim mydec As Decimal

        If ATextBox.Text = String.Empty Then
            Return
        End If
        ' Non-numeric text makes CDec throw; 1234.5 becomes "1,234.50" with current-culture
        ' separators.
        mydec = CDec(ATextBox.Text)
        mystring = mydec.ToString("#,##0.00")
        ATextBox.Text = mystring

    End Sub
    Public Function FindIvalidChars(ByVal AString As String) As String
        Dim rx As New Regex("[a-zA-Z0-9ß_-]")
        Dim wInteger As Integer
        ' Returns the first character outside A–Z, a–z, 0–9, ß, _ and -, e.g. " " for "ab c"; a
        ' fully valid string returns Nothing.
        For wInteger = 0 To AString.Length - 1
            If rx.IsMatch(CStr(AString(wInteger))) = False Then
                Return CStr(AString(wInteger))
            End If
        Next wInteger
    End Function
  
End Module
