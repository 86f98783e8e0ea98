' Loads a dictionary XML file into three lists of codes, long names and recodes that share one
' index, and copies codes and long names into a two-column DataSet table. It also fills combo and
' list boxes from those lists, optionally narrowed by a prefix filter. For a list box, the caller
' picks a mode with SetLongName or SetKey and a prefix with SetFilter before calling GetItems.
' GetItem and GetIndex then map a selected index back to the entry. The second half keeps one-tag
' dictionaries as XML files under clsGlobals.SysFolder: it reads them into any ArrayList, writes
' them back and fills list boxes from them.
Imports System.IO
Imports System.Xml
Imports System.Text

Public Class clsWB
   Private m_Main As FrmMain
   Private m_globals As clsGlobals
	''' <summary>
	''' m_Codes, m_LongNames and m_Recodes are parallel: one index names the same entry in all
	''' three, and GetItem, GetIndex and the key filter in GetItems rely on that.
	''' </summary>
	Private m_LongNames As ArrayList
   Private m_Codes As Arraylist
   Private m_Recodes As ArrayList
   Public m_arrDrillName As Arraylist
   Public m_arrObjekt As Arraylist
   Public m_arrLocation As Arraylist
   Public m_arrPrincipal As Arraylist
   Public m_arrDrillCompanay As Arraylist
   Public m_arrUsers As Arraylist
   Public m_arrProjekt As Arraylist
   Public m_arrSupervision As Arraylist
	Private m_Dataset As DataSet
	''' <summary>
	''' Until SetFilter is called this is Nothing, which VB's = treats as equal to String.Empty, so
	''' GetItems then lists every entry unfiltered.
	''' </summary>
	Private m_Filter As String
	''' <summary>
	''' SetLongName and SetKey keep at most one of these flags true; with neither set, GetItems
	''' leaves a ListBox cleared and empty.
	''' </summary>
	Private m_LongName As Boolean = False
	Private m_Key As Boolean = False
   Public Sub initClass(ByVal globals As clsGlobals)
   End Sub
	Private WithEvents m_Events As clsEvents

	Public Sub New(ByVal events As clsEvents, ByVal globals As clsGlobals)
       MyBase.New()
       m_Events = events
       m_globals = globals
	    m_LongNames = New ArrayList
	    m_Codes = New ArrayList
       m_Recodes = New ArrayList
       m_Dataset = New DataSet
       m_arrDrillName = New ArrayList
       m_arrObjekt = New ArrayList
       m_arrLocation = New ArrayList
       m_arrPrincipal = New ArrayList
       m_arrDrillCompanay = New ArrayList
       m_arrUsers = New ArrayList
       m_arrProjekt = New ArrayList
       m_arrSupervision = New ArrayList
	End Sub
	Public Sub initWb(ByVal AString As String)
       ' Each list starts with a blank entry at index 0, so a control's first choice is empty and
       ' the lists stay aligned; a second call appends another blank and a second copy of the
       ' file's entries.
       m_Codes.Add(String.Empty)
       m_LongNames.Add(String.Empty)
       m_Recodes.Add(String.Empty)
       Dim reader As XmlTextReader = New XmlTextReader(AString)
       ' mandatory or you don't get whitespace nodes back
       reader.WhitespaceHandling = WhitespaceHandling.Significant
       ' read it
       reader.Read()
       ' Each Code, Long and Recode element's text goes to its own list in file order; a read
       ' error shows a message box and keeps what was read so far, and the table is still built.
       Try
           Do
               reader.Read()
               If reader.Name = "Code" Then
                   m_Codes.Add(reader.ReadElementString)
               End If
               If reader.Name = "Long" Then
                   m_LongNames.Add(reader.ReadElementString)
               End If
               If reader.Name = "Recode" Then
                   m_Recodes.Add(reader.ReadElementString)
               End If
           Loop Until reader.EOF
       Catch e As Exception
           MessageBox.Show("Fehler beim Lesen des Wörterbuches: " & e.Message)
       End Try
       reader.Close()
       reader = Nothing

       GetTableItems(m_Dataset)
   End Sub
   Public Sub SetLongName()
		m_LongName = True
		m_Key = False
	End Sub
	Public Sub SetKey()
		m_Key = True
		m_LongName = False
	End Sub
	''' <summary>
	''' A ComboBox gets every long name when m_globals.m_WbIndex is 1 or every code when it is 2,
	''' with no filter; any other value leaves it cleared and empty.
	''' </summary>
	Public Sub GetItems(ByVal AControl As Control)
		Dim wInteger As Integer

		If TypeOf (AControl) Is ComboBox Then
			Dim actCmb As ComboBox = CType(AControl, ComboBox)
			actCmb.Items.Clear()
			If m_globals.m_WbIndex = 1 Then
				For wInteger = 0 To m_LongNames.Count - 1
					actCmb.Items.Add(m_LongNames(wInteger))
				Next
			End If
			If m_globals.m_WbIndex = 2 Then
				For wInteger = 0 To m_Codes.Count - 1
					actCmb.Items.Add(m_Codes(wInteger))
				Next
			End If
		End If

		If TypeOf (AControl) Is ListBox Then
			Dim actLst As ListBox = CType(AControl, ListBox)
			actLst.Visible = False
			actLst.Items.Clear()
			If m_LongName = True Then
				For wInteger = 0 To m_LongNames.Count - 1
					If m_Filter = String.Empty Then
						actLst.Items.Add(m_LongNames(wInteger))
					Else
						If m_LongNames(wInteger).ToString.StartsWith(m_Filter) Then
							actLst.Items.Add(m_LongNames(wInteger))
						End If
					End If
				Next
			End If
			' In key mode the case-sensitive prefix test runs on the recode, but the code at the
			' same index is what gets listed.
			If m_Key = True Then
				For wInteger = 0 To m_Codes.Count - 1
					If m_Filter = String.Empty Then
						actLst.Items.Add(m_Codes(wInteger))
					Else
						If m_Recodes(wInteger).ToString.StartsWith(m_Filter) Then
							actLst.Items.Add(m_Codes(wInteger))
						End If
					End If
				Next
			End If
			actLst.Visible = True
		End If
	End Sub
   ''' <summary>
   ''' Index -1, as IndexOf and an unselected control give, yields an empty string; a ListNr other
   ''' than 0, 1 or 2 falls through and returns Nothing.
   ''' </summary>
   Public Function GetItem(ByVal Index As Integer, ByVal ListNr As Integer) As String
       If Not Index = -1 Then
           If ListNr = 0 Then
               Return CStr(m_Codes(Index))
           ElseIf ListNr = 1 Then
               Return CStr(m_LongNames(Index))
           ElseIf ListNr = 2 Then
               Return CStr(m_Recodes(Index))
           End If
       Else
           Return String.Empty
       End If
   End Function
   ''' <summary>
   ''' ListNr 0, 1 and 2 search codes, long names and recodes for an exact match; the first hit
   ''' wins, -1 means absent, and any other ListNr returns 0.
   ''' </summary>
   Public Function GetIndex(ByVal str As String, ByVal ListNr As Integer) As Integer
       If ListNr = 0 Then
           Return m_Codes.IndexOf(str)
       ElseIf ListNr = 1 Then
           Return m_LongNames.IndexOf(str)
       ElseIf ListNr = 2 Then
           Return m_Recodes.IndexOf(str)
       End If
   End Function
   Public Function GetTableItems(ByVal ADs As DataSet)
		Dim Row As DataRow
		Dim wInteger As Integer
		Dim Table As DataTable
		' DataSet.Clear removes rows but not tables, so a table Tabelle from an earlier call is
		' removed. Rows follow m_LongNames, so m_Codes needs at least as many entries.
		ADs.Clear()
		If ADs.Tables.Contains("Tabelle") Then ADs.Tables.Remove("Tabelle")
		Table = ADs.Tables.Add("Tabelle")
		Table.Columns.Add("Code")
       Table.Columns.Add("Long")
       ' Because initWb puts a blank entry at index 0, the first row has empty Code and Long.
       For wInteger = 0 To m_LongNames.Count - 1
           Row = Table.NewRow
           Row("Code") = m_Codes(wInteger)
           Row("Long") = m_LongNames(wInteger)
           Table.Rows.Add(Row)
       Next
   End Function
   Public Sub SetFilter(ByVal str As String)
       m_Filter = str
   End Sub
   Public Function GetDataSource() As DataSet
       Return m_Dataset
   End Function
   ''' <summary>
   ''' AList is not cleared first, so a second call for the same list duplicates every entry;
   ''' ReadWbGenerals clears first.
   ''' </summary>
   Public Sub initWbGenerals(ByVal AName As String, ByVal ATag As String, ByVal AList As ArrayList)
       Dim mydoc As System.Xml.XmlDocument = New System.Xml.XmlDocument()
       Dim Node As System.Xml.XmlNode
       ' A missing file is first created holding one "keine Angabe" entry. SysFolder is joined to
       ' the name with no separator, so it must end in one.
       If File.Exists(clsGlobals.SysFolder & AName & ".xml") = False Then
           WriteDictionaryfirst(AName, ATag)
       End If
       mydoc.Load(clsGlobals.SysFolder & AName & ".xml")
       For Each Node In mydoc.DocumentElement
           If Node.Name = ATag Then
               ' Only direct children of the root with tag ATag count.
               AList.Add(Node.InnerText.ToString)
           End If
       Next Node
   End Sub
   Public Sub WriteDictionaryfirst(ByVal AWbName As String, ByVal AWbTag As String)

       Dim writer As XmlTextWriter
       Dim encoding As New System.Text.UTF8Encoding

       writer = New XmlTextWriter(clsGlobals.SysFolder & AWbName & ".xml", encoding)
       With writer
           ' indents XML document by 4 spaces per element
           .Formatting = Formatting.Indented
           .Indentation = 4
           ' the XML declaration, which includes the version and encoding type at the start of every document
           .WriteStartDocument()
           ' begin the root element
           .WriteStartElement(AWbName)
           .WriteElementString(AWbTag, "keine Angabe")
           .WriteEndElement()
           .Close()
       End With
   End Sub
   ''' <summary>
   ''' Overwrites the whole file: one AWbTag element per entry, in list order, under a root named
   ''' AWbName, which must therefore be a valid XML name. For "Users", "User" and entries A and B,
   ''' it writes &lt;User&gt;A&lt;/User&gt; and &lt;User&gt;B&lt;/User&gt; inside &lt;Users&gt;,
   ''' which ReadWbGenerals reads back as the same list.
   ''' </summary>
   Public Sub WriteDictionary(ByVal AWbName As String, ByVal AWbTag As String, ByVal AArraylist As Arraylist)
      
       Dim wInteger As Integer
       Dim writer As XmlTextWriter
       Dim encoding As New System.Text.UTF8Encoding

       writer = New XmlTextWriter(clsGlobals.SysFolder & AWbName & ".xml", encoding)
       With writer
           ' indents XML document by 4 spaces per element
           .Formatting = Formatting.Indented
           .Indentation = 4
           ' the XML declaration, which includes the version and encoding type at the start of every document
           .WriteStartDocument()
           ' begin the root element
           .WriteStartElement(AWbName)
           For wInteger = 0 To AArraylist.Count - 1
               .WriteElementString(AWbTag, CStr(AArraylist(wInteger)))
           Next
           .WriteEndElement()
           .Close()
       End With
   End Sub
   ''' <summary>
   ''' Compares each entry's string form with VB's = and stops at the first match; an empty list
   ''' returns False at once.
   ''' </summary>
   Public Function SearchItem(ByVal AItem As String, ByVal AArrayList As ArrayList) As Boolean
       Dim mystring As String
       Dim wInteger As Integer
       Dim wItemExist As Boolean = False
       If AArrayList.Count = 0 Then
           Return wItemExist
       End If

       For wInteger = 0 To AArrayList.Count - 1
           mystring = CStr(AArrayList(wInteger))
           If mystring = AItem Then
               wItemExist = True
               Exit For
           End If
       Next wInteger
       Return wItemExist
   End Function
   ''' <summary>
   ''' The sort after each add moves entries, so indices taken earlier can go stale: adding "a" to
   ''' ["b", "c"] moves "b" from 0 to 1.
   ''' </summary>
   Public Sub AddValue(ByVal AArraylist As ArrayList, ByVal AString As String)
     
       AArraylist.Add(AString)
       AArraylist.Sort()
   End Sub
   ''' <summary>
   ''' Index must lie in 0 to Count - 1 or RemoveAt throws.
   ''' </summary>
   Public Sub DelValue(ByVal AArraylist As ArrayList, ByVal Index As Integer)

       AArraylist.RemoveAt(Index)
       AArraylist.Sort()
   End Sub
   Public Function GetIndexValue(ByVal AArraylist As ArrayList, ByVal AString As String)

       Return AArraylist.IndexOf(AString)
   End Function
   Public Function GetItemFromWb(ByVal AArraylist As ArrayList, ByVal Index As Integer) As String

       Return CStr(AArraylist(Index))
   End Function
   Public Function GetCountValue(ByVal AArraylist As ArrayList) As Integer

       Return AArraylist.Count
   End Function
   Public Sub ClearAllValue(ByVal AArraylist As ArrayList)

       AArraylist.Clear()
   End Sub
   ''' <summary>
   ''' Replaces the list's contents with the file's entries, as initWbGenerals reads them, but a
   ''' missing file is not created, so Load throws.
   ''' </summary>
   Public Sub ReadWbGenerals(ByVal AArraylist As ArrayList, ByVal AName As String, ByVal ATag As String)
       Dim mydoc As System.Xml.XmlDocument = New System.Xml.XmlDocument()
       Dim Node As System.Xml.XmlNode

       Me.ClearAllValue(AArraylist)
       mydoc.Load(clsGlobals.SysFolder & AName & ".xml")
       For Each Node In mydoc.DocumentElement
           If Node.Name = ATag Then
               AArraylist.Add(Node.InnerText.ToString)
           End If
       Next Node
   End Sub
 
   Public Sub GetTableItemsValue(ByVal AArraylist As ArrayList)
       Dim Row As DataRow
       Dim Table As DataTable
       Dim Column As DataColumn
       Dim wInteger As Integer
       Dim ds As System.Data.DataSet

       ds = New DataSet("DS")
       ds.Clear()
       Table = ds.Tables.Add("Tabelle")
       Column = Table.Columns.Add("CODE")

       For wInteger = 0 To AArraylist.Count - 1
           Row = Table.NewRow
           Row("CODE") = AArraylist(wInteger)
           Table.Rows.Add(Row)
       Next
   End Sub
   ''' <summary>
   ''' The box is disabled before clearing and re-enabled only when the list has entries, so an
   ''' empty list leaves it empty and disabled.
   ''' </summary>
   Public Sub FillControlFromArraylist(ByVal AArraylist As ArrayList, ByVal AControl As ListBox)
       Dim wInteger As Integer

       AControl.Enabled = False
       AControl.Items.Clear()
       If AArraylist.Count > 0 Then
           For wInteger = 0 To AArraylist.Count - 1
               AControl.Items.Add(AArraylist(wInteger))
           Next
           AControl.Enabled = True
       End If

   End Sub
End Class
