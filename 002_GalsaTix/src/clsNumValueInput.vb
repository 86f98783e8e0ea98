' Extends TextBox with digit and separator character tables, a decimal-place count and helpers
' built on them. NumValueNonSep tests a character against the digits, NumValueSep against digits
' plus comma, and BuildFormatString turns Decimale into a numeric format string. Init fills the
' tables once in the constructor, so the helpers rely on it having run.
Imports Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms

Public Class clsNumValueInput
    Inherits TextBox

    Private varValueDecimale As Integer
    ''' <summary>
    ''' VB array bounds are inclusive, so ZahlenList has 11 slots; Init fills 0 to 9 and slot 10
    ''' keeps the default null char, which NumValueNonSep also matches.
    ''' </summary>
    Private ZahlenList(10) As Char
    Private ZeichenList(1) As Char
    Private BlackList(50) As Char


    Public Sub New()

        Init()

    End Sub

    Private Sub Init()

        ZahlenList(0) = "0"
        ZahlenList(1) = "1"
        ZahlenList(2) = "2"
        ZahlenList(3) = "3"
        ZahlenList(4) = "4"
        ZahlenList(5) = "5"
        ZahlenList(6) = "6"
        ZahlenList(7) = "7"
        ZahlenList(8) = "8"
        ZahlenList(9) = "9"
        ZeichenList(0) = ","

    End Sub

    Public Property Decimale() As Integer
        Get
            Decimale = varValueDecimale
        End Get

        Set(ByVal value As Integer)
            varValueDecimale = value
        End Set
    End Property

    Function NumValueNonSep(ByVal TestString As Char) As Boolean
        Dim retval As Boolean = False
        Dim Exist As Boolean = False
        For Each Obj As Char In ZahlenList
            If Obj = TestString Then
                Exist = True
                Exit For
            End If
        Next

        If Exist = True Then
            Return True
        End If

        Return retval
    End Function

    Function NumValueSep(ByVal TestString As Char) As Boolean

        Dim retval As Boolean = False
        Dim Exist As Boolean = False

        ' CStr turns each Char array into a String, so the loop runs over the digits, the comma
        ' and the unfilled slots' null chars.
        For Each Obj As Char In CStr(ZahlenList) + CStr(ZeichenList)
            If Obj = TestString Then
                Exist = True
                Exit For
            End If
        Next

        If Exist = True Then
            Return True
        End If

        Return retval

    End Function

    Function BuildFormatString() As String

        Dim FractString As String = ""
        ' Decimale 2 gives ".00" and then "##,##0.00 "; Decimale 0 or below gives "##,##0"
        ' followed by two spaces.
        If Decimale > 0 Then
            FractString = "."
            For ii As Integer = 0 To Decimale - 1
                FractString = FractString + "0"
            Next
        Else
            FractString = " "
        End If

        FractString = FractString & " "

        Return "##,##0" & FractString

    End Function
End Class
