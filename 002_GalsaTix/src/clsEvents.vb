''' <summary>
''' Relays notices from other classes to subscribers as events: each Sub stores its argument in
''' m_String and raises the matching event. The two progress methods share one step counter bounded
''' by SetRange, while error, text and satellite-count notices fire unconditionally.
''' </summary>
Public Class clsEvents

    Event OnProgessMain() 'Hauptformular
    Event StartString(ByVal AString As String)
    Event LoadSuccesString(ByVal AString As String)
    Event ChangedText(ByVal AString As String)
    Event OnProgressDrill(ByVal AString As String) 'Bohrformular
    Event OnProgressGPS(ByVal ASatCount As Integer) 'GPS Formular
    Event WbError(ByVal AString As String) 'Fehler bei Access 

    Private m_min As Integer
    Private m_max As Integer
    Private m_step As Integer
    Private m_String As String
    Private m_Message As String

    Public Sub LoadWbError(ByVal AString As String)
        m_String = AString
        RaiseEvent WbError(m_String)
    End Sub
    Public Sub ProgressTask()
        ' ProgressTask and ProgressTaskDrill advance the same m_step, so mixing them spends one
        ' shared budget; after SetRange(0, 20), the 22nd call and every later one raise nothing
        ' until SetRange runs again.
        If m_step <= m_max Then
            RaiseEvent OnProgessMain()
            m_step += 1
        End If
    End Sub

    ''' <summary>
    ''' m_min is only returned by GetRange; the counter always restarts at 0.
    ''' </summary>
    Public Sub SetRange(ByVal min As Integer, ByVal max As Integer)
        m_min = min
        m_max = max
        m_step = 0
    End Sub

    Public Sub GetRange(ByRef min As Integer, ByRef max As Integer)
        min = m_min
        max = m_max
    End Sub

    Public Sub giveStartSring(ByVal AString As String)
        m_String = AString
        RaiseEvent StartString(m_String)
    End Sub
    Public Sub TextChanged(ByVal AString As String)
        m_String = AString
        RaiseEvent ChangedText(m_String)
    End Sub
    Public Sub LoadSucces(ByVal AString As String)
        m_String = AString
        RaiseEvent LoadSuccesString(m_String)
    End Sub

    Public Sub ProgressTaskDrill(ByVal AString As String)
        m_String = AString
        If m_step <= m_max Then
            RaiseEvent OnProgressDrill(m_String)
            m_step += 1
        End If
    End Sub

    Public Sub SetSatCounter(ByVal ASatCount As Integer)
        RaiseEvent OnProgressGPS(ASatCount)
    End Sub

End Class
