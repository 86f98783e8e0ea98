''' <summary>
''' Class to POCO model of Logging
''' </summary>
Public Class Logging

#Region " Enumerator "
    ''' <summary>
    ''' Type member
    ''' </summary>
    Enum EnumLevel
        ''' <summary>
        ''' Levels are spaced by 10. log writes an entry only when its level is at least _Level, so
        ''' a threshold of None lets only None-level calls through.
        ''' </summary>
        Message = 0
        Information = 10
        Warning = 20
        Exlamation = 30
        Critical = 40
        None = 50
    End Enum

    ''' <summary>
    ''' Type member
    ''' </summary>
    Enum EnumHandler
        Debuggging = 0
        FileHandler = 1
    End Enum
#End Region

#Region " private member "
    ''' <summary>
    ''' Type member
    ''' </summary>
    Private _Handler As EnumHandler = EnumHandler.Debuggging

    ''' <summary>
    ''' The threshold defaults to the lowest level, so every entry passes.
    ''' </summary>
    Private _Level As EnumLevel = EnumLevel.Message
    ''' <summary>
    ''' Type member
    ''' </summary>
    Private _Format As String

    ''' <summary>
    ''' Type member
    ''' </summary>
    Friend Message As String
#End Region

#Region " implement member "
    ''' <summary>
    ''' Implement method
    ''' </summary>
    Public Sub log(ByVal aLevel As EnumLevel, ByVal aMessage As String, ByVal ParamArray args As String())

        Dim intL As Integer

        ' Entries below the threshold are dropped before any formatting.
        If aLevel >= _Level Then

            'Result List<String>
            Dim Result As New List(Of String)

            'Prepare datetime format
            Dim strDateTime As String = DateTime.Now.ToString(IIf(_Handler = EnumHandler.Debuggging, "", "yyyy'-'MM'-'dd' '") & "HH':'mm':'ss'.'fff")

            'Buil first line
            Result.Add(String.Format("{0} {1,-12} {2}", strDateTime, aLevel.ToString, aMessage))

            ' Extra lines are framed by rules of 99 minus the timestamp width. That is 87
            ' characters for "HH:mm:ss.fff" alone, or 76 when the date is included for the file
            ' handler.
            If args.Count > 0 Then
                'Set other space
                Dim strOtherSpace As String = Space(strDateTime.Length)

                'Add line
                Result.Add(StrDup(99 - strDateTime.Length, "-"))

                'Add data stack
                For intL = 0 To args.GetUpperBound(0)
                    ' Indented by the timestamp width plus one space, so the text lines up with
                    ' the level column.
                    Result.Add(String.Format("{0} {1}", strOtherSpace, args(intL)))
                Next

                'Add line
                Result.Add(StrDup(99 - strDateTime.Length, "="))
            End If

            'Send to handler
            Select Case _Handler
                Case EnumHandler.FileHandler

                Case Else
                    For Each strRow As String In Result

                    Next
            End Select

        End If

    End Sub
#End Region

#Region " depencency method "
    ''' <summary>
    ''' Method to informating logging
    ''' </summary>
    Sub Information(ByVal aMessage As String, ByVal ParamArray args As String())

        ' These wrappers fix the level. Message level has no wrapper and goes through log
        ' directly.
        log(EnumLevel.Information, aMessage, args)

    End Sub

    ''' <summary>
    ''' DoSomething for warning logging
    ''' </summary>
    Sub Warning(ByVal aMessage As String, ByVal ParamArray args As String())

        log(EnumLevel.Warning, aMessage, args)

    End Sub

    ''' <summary>
    ''' DoSomething for exlamation logging
    ''' </summary>
    Sub Exlamation(ByVal aMessage As String, ByVal ParamArray args As String())

        log(EnumLevel.Exlamation, aMessage, args)

    End Sub

    ''' <summary>
    ''' DoSomething for critical logging
    ''' </summary>
    Sub Critical(ByVal aMessage As String, ByVal ParamArray args As String())

        log(EnumLevel.Critical, aMessage, args)

    End Sub
#End Region

End Class
