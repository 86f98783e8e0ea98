' Loads and saves GPS connection settings as the elements Port, Baudrate, Paritaet, DatenBits,
' StopBits and Protokoll in SYGPS.xml, inside clsGlobals.SysFolder. initClass stores the globals
' reference and reads the file at once, so SysFolder must already be set, as the clsGlobals
' constructor does. writeSettings writes the public fields back under the same element names
' readSettings looks for, so a write followed by a read restores the same values.
Imports Microsoft.VisualBasic
Imports System
Imports System.Math
Imports System.Collections
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml

Public Class clsGPS

    Private m_globals As clsGlobals

    Public strPort As String = String.Empty
    Public intBaud As Integer = 0
    Public IntParitaet As String = 0
    Public intDBit As Integer = 0
    Public intSBit As Integer = 0
    Public strProtokoll As String = String.Empty
    Public m_GpsSettings As New ArrayList
    
    Public Sub initClass(ByVal globals As clsGlobals)
        m_globals = globals
        readSettings()
    End Sub

    Public Sub writeSettings()
        Dim utf As New UTF8Encoding
        ' XmlTextWriter creates or overwrites SYGPS.xml, so only the six current values remain in
        ' it.
        Dim xmlwriter As New XmlTextWriter(clsGlobals.SysFolder & "SYGPS.xml", utf)

        ' starting document
        With xmlwriter
            .Formatting = Formatting.Indented
            .Indentation = 4
            .WriteStartDocument()
            .WriteStartElement("GPS-Settings")
            .WriteElementString("Port", strPort)
            .WriteElementString("Baudrate", intBaud)
            .WriteElementString("Paritaet", IntParitaet)
            .WriteElementString("DatenBits", intDBit)
            .WriteElementString("StopBits", intSBit)
            .WriteElementString("Protokoll", strProtokoll)
            
            .WriteEndElement()
            .Close()
        End With

    End Sub

    Public Sub readSettings()

        Dim setDocument As New XmlDocument
        ' There is no Try here, so a missing or malformed SYGPS.xml throws out of readSettings and
        ' out of initClass.
        setDocument.Load(clsGlobals.SysFolder & "SYGPS.xml")
        Dim node As XmlNode

        ' Only direct children of the root element are checked; unknown names are ignored, and a
        ' repeated element overwrites the earlier value.
        For Each node In setDocument.DocumentElement
            If node.Name = "Port" Then
                strPort = node.InnerXml
            End If
            If node.Name = "Baudrate" Then
                ' The element text is converted implicitly to Integer, so non-numeric text throws
                ' at this assignment.
                intBaud = node.InnerXml
            End If
            If node.Name = "Paritaet" Then
                IntParitaet = node.InnerXml
            End If
            If node.Name = "DatenBits" Then
                intDBit = node.InnerXml
            End If
            If node.Name = "StopBits" Then
                intSBit = node.InnerXml
            End If
            If node.Name = "Protokoll" Then
                strProtokoll = node.InnerXml
            End If
        Next
    End Sub
End Class
