' Holds one drill record in memory and moves it between those objects and an XML file named
' clsGlobals.activeDrillFile plus ".xml". The general values live by position in m_generals, while
' layers, samples, borehole extensions, backfillings and installations sit in their own collection
' objects. InitClass must run after construction and before readXml or writeDataToXml, because
' both use the element-name lookup and readXml also uses the clsEvents instance that InitClass
' supplies. readXml appends to the collections, so ClearAllObjekts has to run first for a fresh
' load. MakeCopyFromGenerals and IsDifferent together detect edits to the general values.
Imports System.Data.SqlClient
Imports System.Data
Imports System.Data.OleDb
Imports System.Xml
Imports System.Text

Public Class clsBohrung

    'Datenhaftung der Stammdaten des Prospektes
    Public m_generals As New ArrayList
    ''' <summary>
    ''' m_generals is expected to hold the 17 general values in the order writeDataToXml reads them,
    ''' ID at index 0 through KOMMENTAR at 16. This copy is the snapshot IsDifferent compares
    ''' against, and only MakeCopyFromGenerals fills it.
    ''' </summary>
    Public m_generalsCopy As New ArrayList

    'Globale Daten 
    Private m_globals As clsGlobals

    'Die Layerdaten
    Public m_Layers As clsLayers

    'Die Samples 
    Public m_Samples As clsSamples

    'Die Bohrungserweiterungen
    Public m_Borholes As clsBorholes

    'Die Verfüllungen
    Public m_Backfillings As clsBackfillings

    'Die Einbauten
    Public m_Installations As clsInstallations

    'Das Formular 
    Public m_bohrung As FrmDrill

    ''' <summary>
    ''' Maps keys such as "Layers" to the element names used both when writing and when matching
    ''' nodes in readXml, so a file written here is read back into the same sections.
    ''' </summary>
    Private m_xmlressources As clsXmlRessources

    ''' <summary>
    ''' Created anew by each InitClass call; readXml raises one drill progress event through it per
    ''' recognized top-level section.
    ''' </summary>
    Private WithEvents m_Events As clsEvents

    Public m_activate As Boolean

    ''' <summary>
    ''' Filled by DSReadXML and not cleared anywhere in this class, so repeated reads go into the
    ''' same DataSet.
    ''' </summary>
    Public DS_Samples As New DataSet

    ''' <summary>
    ''' Only creates empty collections; the form, the XML names and the event source arrive later
    ''' through InitClass.
    ''' </summary>
    Public Sub New(ByVal globals As clsGlobals)
        'is beim Programmstart im Konstruktor des Hauptformes
        'die globalen Ressourcen müssen anfänglich übergeben werden.

        m_globals = globals
        m_Layers = New clsLayers
        m_Samples = New clsSamples
        m_Borholes = New clsBorholes
        m_Backfillings = New clsBackfillings
        m_Installations = New clsInstallations

        m_generals = New ArrayList
        m_generalsCopy = New ArrayList

    End Sub

    ''' <summary>
    ''' Takes a snapshot of the general values so IsDifferent can detect later edits; the earlier
    ''' snapshot is discarded first, and the copy holds the same element objects rather than clones.
    ''' </summary>
    Public Sub MakeCopyFromGenerals()
        Dim i As Integer
        m_generalsCopy.Clear()

        For i = 0 To m_generals.Count - 1
            m_generalsCopy.Add(m_generals(i))
        Next

    End Sub

    ''' <summary>
    ''' Returns True when the snapshot is empty, the counts differ, or any position differs; e.g.
    ''' generals {"A","B"} against copy {"A","C"} fails at index 1 and returns True. An empty
    ''' snapshot counts as different even when m_generals is empty too.
    ''' </summary>
    Public Function IsDifferent() As Boolean
        Dim i As Integer
        Isdifferent = False

        If m_generalsCopy.Count = 0 Then Isdifferent = True : Exit Function
        If m_generals.Count <> m_generalsCopy.Count Then Isdifferent = True : Exit Function

        For i = 0 To m_generals.Count - 1
            ' <> on two Object elements is resolved by late binding at run time, so string items
            ' compare by value.
            If m_generals(i) <> m_generalsCopy(i) Then
                IsDifferent = True
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' Must run before readXml or writeDataToXml, which both dereference m_xmlressources; readXml
    ''' also raises progress through m_Events.
    ''' </summary>
    Public Sub InitClass(ByVal bohrung As FrmDrill, ByVal xmlressources As clsXmlRessources)

        m_bohrung = bohrung

        'XML 
        m_xmlressources = xmlressources

        m_Events = New clsEvents

        ' The form receives the same clsEvents instance that readXml later raises progress
        ' through.
        m_bohrung.InitEvents(m_Events)

        ' With min 0 and max 20 the counter starts at 0 and ProgressTaskDrill raises while it is
        ' at most 20, so up to 21 progress events fire; readXml uses at most 4 of them.
        m_Events.SetRange(0, 20)

        m_activate = False

    End Sub

    ''' <summary>
    ''' Rewrites the whole record as one XML file in this order: root, GeneralData, Layers, Samples,
    ''' then one Extension element grouping boreholes, backfills and well casings. Container names
    ''' come from m_B_Row, while field element names are fixed here; readXml ignores the field names
    ''' and relies on this order.
    ''' </summary>
    Public Sub writeDataToXml()

        Try

            ' The parameterless UTF8Encoding writes no byte order mark.
            Dim Enc As New UTF8Encoding()
            ' An existing file with this name is overwritten.
            Dim xw As New XmlTextWriter(clsGlobals.activeDrillFile & ".xml", Enc)

            With xw
                'Formatting setzen 
                .Formatting = Formatting.Indented
                .Indentation = 4

                .WriteStartDocument()

                ' Opens the root element in the namespace looked up under "Aufschluss".
                .WriteStartElement(m_xmlressources.m_B_Row("Drill"), m_xmlressources.m_B_Row("Aufschluss"))
                .WriteStartElement(m_xmlressources.m_B_Row("GeneralData"))
                ' Indices 0 to 16 must all exist; a shorter m_generals throws
                ' ArgumentOutOfRangeException, which the catch below reports as a file error.
                .WriteElementString("ID", m_generals.Item(0))
                .WriteElementString("SHORTNAME", m_generals.Item(1))
                .WriteElementString("LONGNAME", m_generals.Item(2))
                .WriteElementString("OBJEKT", m_generals.Item(3))
                .WriteElementString("BRGORT", m_generals.Item(4))
                .WriteElementString("XCOORD", m_generals.Item(5))
                .WriteElementString("YCOORD", m_generals.Item(6))
                .WriteElementString("ZCOORDB", m_generals.Item(7))
                .WriteElementString("Zeitstempel", m_generals.Item(8))
                .WriteElementString("AUFTRAG", m_generals.Item(9))
                .WriteElementString("BOHRFIRMA", m_generals.Item(10))
                .WriteElementString("BEARBEITER", m_generals.Item(11))
                .WriteElementString("BOHRZ_VON", m_generals.Item(12))
                .WriteElementString("BOHRZ_BIS", m_generals.Item(13))
                .WriteElementString("PROJEKT", m_generals.Item(14))
                .WriteElementString("AUFSICHT", m_generals.Item(15))
                .WriteElementString("KOMMENTAR", m_generals.Item(16))
                .WriteEndElement()

                Dim i As Integer
                .WriteStartElement(m_xmlressources.m_B_Row("Layers"))
                ' Each layer's m_arrlayer needs at least 13 entries (0 to 12); entries beyond
                ' index 12 are not written.
                For i = 0 To m_Layers.GetCount - 1
                    .WriteStartElement(m_xmlressources.m_B_Row("Layer"))
                    .WriteElementString("DEPTH_FROM", m_Layers.GetLayer(i).m_arrlayer(0))
                    .WriteElementString("DEPTH_TO", m_Layers.GetLayer(i).m_arrlayer(1))
                    .WriteElementString("PETRO", m_Layers.GetLayer(i).m_arrlayer(2))
                    .WriteElementString("ERGBEM", m_Layers.GetLayer(i).m_arrlayer(3))
                    .WriteElementString("GENESE", m_Layers.GetLayer(i).m_arrlayer(4))
                    .WriteElementString("STRAT", m_Layers.GetLayer(i).m_arrlayer(5))
                    .WriteElementString("FARBE", m_Layers.GetLayer(i).m_arrlayer(6))
                    .WriteElementString("ZUSATZ", m_Layers.GetLayer(i).m_arrlayer(7))
                    .WriteElementString("BESCHBG", m_Layers.GetLayer(i).m_arrlayer(8))
                    .WriteElementString("BESCHBV", m_Layers.GetLayer(i).m_arrlayer(9))
                    .WriteElementString("GRUPPE", m_Layers.GetLayer(i).m_arrlayer(10))
                    .WriteElementString("KALKGEH", m_Layers.GetLayer(i).m_arrlayer(11))
                    .WriteElementString("BEMERK", m_Layers.GetLayer(i).m_arrlayer(12))
                    .WriteEndElement() 'layer
                Next
                .WriteEndElement()    'layers

                .WriteStartElement(m_xmlressources.m_B_Row("Samples"))
                ' Each sample needs at least 10 entries (0 to 9).
                For i = 0 To m_Samples.GetCount - 1
                    .WriteStartElement(m_xmlressources.m_B_Row("Sample"))
                    .WriteElementString("ID", m_Samples.GetSample(i).m_sample(0))
                    .WriteElementString("INVZBEG", m_Samples.GetSample(i).m_sample(1))
                    .WriteElementString("INVZEND", m_Samples.GetSample(i).m_sample(2))
                    .WriteElementString("INVNAME", m_Samples.GetSample(i).m_sample(3))
                    .WriteElementString("PART", m_Samples.GetSample(i).m_sample(4))
                    .WriteElementString("PMAT", m_Samples.GetSample(i).m_sample(5))
                    .WriteElementString("PUNT", m_Samples.GetSample(i).m_sample(6))
                    .WriteElementString("PLAB", m_Samples.GetSample(i).m_sample(7))
                    .WriteElementString("PLABNR", m_Samples.GetSample(i).m_sample(8))
                    .WriteElementString("PERG", m_Samples.GetSample(i).m_sample(9))
                    .WriteEndElement() 'Sample
                Next
                .WriteEndElement()     'Samples

                ''Erweiterung
                .WriteStartElement(m_xmlressources.m_B_Row("Extension"))
                ''Bohrloch
                For i = 0 To m_Borholes.GetCount - 1
                    ' Boreholes need 5 entries, backfills 6 and well casings 7; all three kinds go
                    ' inside the single Extension element, distinguished only by their element
                    ' names.
                    .WriteStartElement(m_xmlressources.m_B_Row("Borehole"))
                    .WriteElementString("BLBEG", m_Borholes.GetBorhole(i).m_borhole(0))
                    .WriteElementString("BLEND", m_Borholes.GetBorhole(i).m_borhole(1))
                    .WriteElementString("BLWIDE", m_Borholes.GetBorhole(i).m_borhole(2))
                    .WriteElementString("BLVERF", m_Borholes.GetBorhole(i).m_borhole(3))
                    .WriteElementString("BLWERK", m_Borholes.GetBorhole(i).m_borhole(4))
                    .WriteEndElement()
                Next
                ''Verfüllung
                For i = 0 To m_Backfillings.GetCount - 1
                    .WriteStartElement(m_xmlressources.m_B_Row("Backfill"))
                    .WriteElementString("VFCODE", m_Backfillings.GetBackfilling(i).m_backfilling(0))
                    .WriteElementString("VFBEG", m_Backfillings.GetBackfilling(i).m_backfilling(1))
                    .WriteElementString("VFEND", m_Backfillings.GetBackfilling(i).m_backfilling(2))
                    .WriteElementString("VFTYP", m_Backfillings.GetBackfilling(i).m_backfilling(3))
                    .WriteElementString("VFKGVON", m_Backfillings.GetBackfilling(i).m_backfilling(4))
                    .WriteElementString("VFKGBIS", m_Backfillings.GetBackfilling(i).m_backfilling(5))
                    .WriteEndElement()
                Next
                ''Einbauten
                For i = 0 To m_Installations.GetCount - 1
                    .WriteStartElement(m_xmlressources.m_B_Row("WellCasing"))
                    .WriteElementString("ELCODE", m_Installations.GetInstallation(i).m_Installation(0))
                    .WriteElementString("ELBEG", m_Installations.GetInstallation(i).m_Installation(1))
                    .WriteElementString("ELEND", m_Installations.GetInstallation(i).m_Installation(2))
                    .WriteElementString("ELWIDE", m_Installations.GetInstallation(i).m_Installation(3))
                    .WriteElementString("ELTHICKN", m_Installations.GetInstallation(i).m_Installation(4))
                    .WriteElementString("ELTYP", m_Installations.GetInstallation(i).m_Installation(5))
                    .WriteElementString("ELMAT", m_Installations.GetInstallation(i).m_Installation(6))
                    .WriteEndElement()
                Next
                ' Closes Extension; the next WriteEndElement closes the root.
                .WriteEndElement()

                .WriteEndElement()
                ' Close flushes the indented output and releases the file.
                .Close()
            End With

        Catch ex As Exception
            ' Any exception ends up here, including a missing general value or row entry; the
            ' message carries the exception text.
            MessageBox.Show("Dateifehler: " & ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Loads the file, if it exists, into the in-memory objects and appends to whatever they
    ''' already hold. Each value is taken from child nodes in document order, so position, not
    ''' element name, decides its index.
    ''' </summary>
    Public Sub readXml()

        Dim xmlData As New XmlDocument
        ' Without a resolver, external DTDs and entities referenced by the file are not fetched.
        xmlData.XmlResolver = Nothing

        Try
            ' A missing file leaves all collections unchanged and shows no message.
            If (System.IO.File.Exists(clsGlobals.activeDrillFile & ".xml")) Then
                xmlData.Load(clsGlobals.activeDrillFile & ".xml")
                Dim xnode As XmlNode
                Dim xchildnode As XmlNode
                Dim xsubchildnode As XmlNode

                ' Top-level elements whose names match none of the four cases are skipped.
                For Each xnode In xmlData.DocumentElement
                    Select Case xnode.Name
                        Case m_xmlressources.m_B_Row("GeneralData")
                            m_Events.ProgressTaskDrill(m_xmlressources.m_B_Row("GeneralData"))
                            For Each xchildnode In xnode.ChildNodes
                                ' Values are appended, so loading twice without ClearAllObjekts
                                ' gives 34 entries, and writeDataToXml would still write only the
                                ' first 17.
                                m_generals.Add(xchildnode.InnerText)
                            Next

                        Case m_xmlressources.m_B_Row("Layers")
                            m_Events.ProgressTaskDrill(m_xmlressources.m_B_Row("Layers"))
                            For Each xchildnode In xnode.ChildNodes
                                ' A fresh layer for each Layer element; its values are stored in
                                ' element order, e.g. DEPTH_FROM at index 0.
                                Dim ali As New clsLayer
                                For Each xsubchildnode In xchildnode.ChildNodes
                                    ali.m_arrlayer.Add(xsubchildnode.InnerText)
                                Next
                                m_Layers.Addlayer(ali)
                            Next

                        Case m_xmlressources.m_B_Row("Samples")

                            m_Events.ProgressTaskDrill(m_xmlressources.m_B_Row("Samples"))
                            For Each xchildnode In xnode.ChildNodes
                                Dim als As New clsSample
                                For Each xsubchildnode In xchildnode.ChildNodes
                                    als.m_sample.Add(xsubchildnode.InnerText)
                                Next
                                m_Samples.AddSample(als)
                            Next

                        Case m_xmlressources.m_B_Row("Extension")
                            m_Events.ProgressTaskDrill(m_xmlressources.m_B_Row("Extension"))
                            For Each xchildnode In xnode.ChildNodes
                                ' Children of Extension are sorted by their own name into the
                                ' three collections; any other name is skipped.
                                Select Case xchildnode.Name
                                    Case m_xmlressources.m_B_Row("Borehole")
                                        Dim bls As New clsBorhole
                                        For Each xsubchildnode In xchildnode.ChildNodes
                                            bls.m_borhole.Add(xsubchildnode.InnerText)
                                        Next
                                        m_Borholes.AddBorhole(bls)
                                    Case m_xmlressources.m_B_Row("Backfill")
                                        Dim vfs As New clsBackfilling
                                        For Each xsubchildnode In xchildnode.ChildNodes
                                            vfs.m_backfilling.Add(xsubchildnode.InnerText)
                                        Next
                                        m_Backfillings.AddBackfilling(vfs)
                                    Case m_xmlressources.m_B_Row("WellCasing")
                                        Dim ebs As New clsInstallation
                                        For Each xsubchildnode In xchildnode.ChildNodes
                                            ebs.m_Installation.Add(xsubchildnode.InnerText)
                                        Next
                                        m_Installations.AddInstallation(ebs)
                                End Select
                            Next

                    End Select
                Next
            End If
        Catch ex As XmlException
            ' Only XmlException is handled here; file access errors propagate to the caller.
            MessageBox.Show("Lesefehler")
        End Try

    End Sub

    ''' <summary>
    ''' Reads the same file into DS_Samples, inferring tables from the XML, and returns it as Object
    ''' because no return type is declared. There is no existence check, so a missing file throws to
    ''' the caller.
    ''' </summary>
    Public Function DSReadXML()
        DS_Samples.ReadXml(clsGlobals.activeDrillFile & ".xml")
        Return DS_Samples
    End Function

    ''' <summary>
    ''' Empties the general values and every collection. m_generalsCopy keeps its old snapshot, so
    ''' IsDifferent afterwards compares against the previous record.
    ''' </summary>
    Public Sub ClearAllObjekts()
        m_generals.Clear()
        m_Layers.ClearAllLayers()
        m_Samples.ClearAllSamples()
        m_Borholes.ClearAllBorhole()
        m_Backfillings.ClearAllBackfilling()
        m_Installations.ClearAllInstallation()
    End Sub

    ''' <summary>
    ''' Loads a fixed file from SysFolder and shows the inner XML of every root grandchild named
    ''' Long or Code, one message box each.
    ''' </summary>
    Public Sub TestReadXML()

        Dim xmlData As New XmlDocument
        xmlData.XmlResolver = Nothing
        xmlData.Load(clsGlobals.SysFolder & "BL30141.xml")

        Dim xnode As XmlNode
        Dim xchildnode As XmlNode

        For Each xnode In xmlData.DocumentElement
            For Each xchildnode In xnode.ChildNodes
                If xchildnode.Name = "Long" Then
                    MessageBox.Show(xchildnode.InnerXml)

                End If

                If xchildnode.Name = "Code" Then
                    MessageBox.Show(xchildnode.InnerXml)
                End If

            Next
        Next

    End Sub

End Class
