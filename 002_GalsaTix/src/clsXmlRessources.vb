' Reads the text resources in SYRESSOURCEN.xml under clsGlobals.SysFolder into one DataSet and
' publishes one table per form or class as a public field, each paired with a row field. Table and
' row fields stay Nothing until readXmltoDS has run.
Imports System.Xml
Public Class clsXmlRessources


    Private m_globals As clsGlobals

    Public m_C_Tab As DataTable
    Public m_M_Tab As DataTable
    Public m_P_Tab As DataTable
    Public m_D_Tab As DataTable
    Public m_GE_Tab As DataTable
    Public m_L_Tab As DataTable
    Public m_SL_Tab As DataTable
    Public m_I_Tab As DataTable
    Public m_S_Tab As DataTable
    Public m_A_Tab As DataTable
    Public m_SE_Tab As DataTable
    Public m_GPS_Tab As DataTable
    Public m_Dir_Tab As DataTable
    Public m_G_Tab As DataTable
    Public m_B_Tab As DataTable

    Public m_C_Row As DataRow
    Public m_M_Row As DataRow
    Public m_P_Row As DataRow
    Public m_D_Row As DataRow
    Public m_GE_Row As DataRow
    Public m_L_Row As DataRow
    Public m_SL_Row As DataRow
    Public m_I_Row As DataRow
    Public m_S_Row As DataRow
    Public m_A_Row As DataRow
    Public m_SE_Row As DataRow
    Public m_GPS_Row As DataRow
    Public m_Dir_Row As DataRow
    Public m_G_Row As DataRow
    Public m_B_Row As DataRow
    Public Sub New(ByVal globals As clsGlobals)
        m_globals = globals

    End Sub

    ''' <summary>
    ''' ReadXml infers the table names from the file's element names. If a name is missing, its
    ''' field gets Nothing and the Rows access that follows throws NullReferenceException, so every
    ''' later table is left unread.
    ''' </summary>
    Public Sub readXmltoDS()
        Dim i As Integer
        Dim ds As New DataSet


        ds.ReadXml(clsGlobals.SysFolder & "SYRESSOURCEN.xml")
        ' for generals
        m_C_Tab = ds.Tables("Common")

        ' Each loop assigns every row in turn, so the row field ends holding the last row: with
        ' one row it is that row, with three it is the third. An empty table leaves the field as
        ' it was, Nothing on the first call.
        For i = 0 To m_C_Tab.Rows.Count - 1
            m_C_Row = m_C_Tab.Rows(i)
        Next

        ' for all main forms
        m_M_Tab = ds.Tables("FormMain")

        For i = 0 To m_M_Tab.Rows.Count - 1
            m_M_Row = m_M_Tab.Rows(i)
        Next

        'for projekt
        m_P_Tab = ds.Tables("FormProjekt")

        For i = 0 To m_P_Tab.Rows.Count - 1
            m_P_Row = m_P_Tab.Rows(i)
        Next

        'for drill
        m_D_Tab = ds.Tables("FormDrill")

        For i = 0 To m_D_Tab.Rows.Count - 1
            m_D_Row = m_D_Tab.Rows(i)
        Next

        'for Generals
        m_GE_Tab = ds.Tables("FormGenerals")

        For i = 0 To m_GE_Tab.Rows.Count - 1
            m_GE_Row = m_GE_Tab.Rows(i)
        Next

        'for layer
        m_L_Tab = ds.Tables("FormLayer")

        For i = 0 To m_L_Tab.Rows.Count - 1
            m_L_Row = m_L_Tab.Rows(i)
        Next

      
        'for sample
        m_S_Tab = ds.Tables("FormSample")

        For i = 0 To m_S_Tab.Rows.Count - 1
            m_S_Row = m_S_Tab.Rows(i)
        Next

        'for Extension
        m_A_Tab = ds.Tables("FormExtension")

        For i = 0 To m_A_Tab.Rows.Count - 1
            m_A_Row = m_A_Tab.Rows(i)
        Next

        'for Input

        m_I_Tab = ds.Tables("FormInput")

        For i = 0 To m_I_Tab.Rows.Count - 1
            m_I_Row = m_I_Tab.Rows(i)
        Next

        ' for Search
        m_SE_Tab = ds.Tables("FormSearch")

        For i = 0 To m_SE_Tab.Rows.Count - 1
            m_SE_Row = m_SE_Tab.Rows(i)
        Next

        ' for GPS
        m_GPS_Tab = ds.Tables("FormGPSSettings")

        For i = 0 To m_GPS_Tab.Rows.Count - 1
            m_GPS_Row = m_GPS_Tab.Rows(i)
        Next

        'for Dir
        m_Dir_Tab = ds.Tables("FormDir")

        For i = 0 To m_Dir_Tab.Rows.Count - 1
            m_Dir_Row = m_Dir_Tab.Rows(i)
        Next

        'for clsGlobals
        m_G_Tab = ds.Tables("clsGlobals")

        For i = 0 To m_G_Tab.Rows.Count - 1
            m_G_Row = m_G_Tab.Rows(i)
        Next
        'for clsBohrung
        m_B_Tab = ds.Tables("clsBohrung")

        For i = 0 To m_B_Tab.Rows.Count - 1
            m_B_Row = m_B_Tab.Rows(i)
        Next
    End Sub
End Class
