' Keeps one shared configuration object that reads geodin.ini from a chosen folder and lists the
' configured databases with their ADO connection strings. Setting GeODinAFolder reads the ini
' text, picking its encoding from the file's first bytes, and records whether the folder or the
' text changed. Databases then parses that cached text with regular expressions, so the folder
' must be set before it is read. Every constructor call replaces the shared instance returned by
' getGeODinConfiguration.
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Public Class GeODinConfiguration
	Private Shared sGeODinConf As GeODinConfiguration

	Private _GeODinAFolder As String
	Private _GeODinIniText As String
	Private _GeODinIniAltered As Boolean

	Public Shared Function getGeODinConfiguration() As GeODinConfiguration
		If sGeODinConf Is Nothing Then
			sGeODinConf = New GeODinConfiguration
		End If
		Return sGeODinConf
	End Function

	Public Sub New()
		' Any New replaces the shared instance, so getGeODinConfiguration returns whichever object
		' was constructed last.
		sGeODinConf = Me
	End Sub

	Public Property GeODinAFolder() As String
		Get
			Return _GeODinAFolder
		End Get
		Set(ByVal value As String)
			Try
				Dim GeODinIniFileName As String
				Dim GeODinIniText As String
				GeODinIniFileName = System.IO.Path.Combine(value, "geodin.ini")
				' If reading fails the exception escapes before any field changes, so the previous
				' folder and text stay. Setting the same folder twice with an unchanged file makes
				' GeODinIniAltered False.
				GeODinIniText = Me.ReadAllText(GeODinIniFileName)
				'Neue Datei?
				_GeODinIniAltered = Not ((_GeODinAFolder = value) _
					AndAlso (_GeODinIniText = GeODinIniText))
				_GeODinAFolder = value
				_GeODinIniText = GeODinIniText
			Catch ex As System.Exception
				Throw ex
			End Try
		End Set
	End Property

	Public ReadOnly Property GeODinIniAltered() As Boolean
		Get
			Return _GeODinIniAltered
		End Get
	End Property

	Public ReadOnly Property Databases() As Dictionary(Of String, String)
		Get
			Dim DBConf As String
			Dim DBIni As String
			Dim DBList As New List(Of String)
			Dim DatNameList As New Dictionary(Of String, String)

			Dim eMatch As Match
			Dim eRe As String

			' GeODin.ini
			eRe = "(^|\r\n)\[Systemdatabases\](?<sec>[\s\S]*?)(\r\n\[|$)"
			' Takes the body of the [Systemdatabases] section, up to the next line starting with
			' "[" or the end of the text.
			eMatch = Regex.Match(_GeODinIniText, eRe, RegexOptions.IgnoreCase Or RegexOptions.Compiled)
			If eMatch.Success Then
				DBConf = eMatch.Groups("sec").Value
				' Each line such as "DB1=Boreholes.mdb" adds its trimmed value, here
				' "Boreholes.mdb".
				eRe = "(^|\n)DB\d*?[ \t]*?=[ \t]*?(?<val>\S[ \S]*?)(\r|$)"
				eMatch = Regex.Match(DBConf, eRe, RegexOptions.IgnoreCase Or RegexOptions.Compiled)
				Do While eMatch.Success
					DBList.Add(eMatch.Groups("val").Value)
					eMatch = eMatch.NextMatch
				Loop

				For Each db As String In DBList
					' A section named after the database inside geodin.ini is used first.
					' Otherwise the folder's file with the extension changed to ini is read, so
					' "Boreholes.mdb" becomes "Boreholes.ini".
					eRe = "(^|\r\n)\[" & Regex.Escape(db) & "\](?<sec>[\s\S]*?)(\r\n\[|$)"
					eMatch = Regex.Match(_GeODinIniText, eRe, RegexOptions.IgnoreCase Or RegexOptions.Compiled)
					Dim GeODinDBIni As String = Path.Combine(_GeODinAFolder, Path.ChangeExtension(db, "ini"))
					If eMatch.Success Then
						DBIni = eMatch.Groups("sec").Value
					ElseIf File.Exists(GeODinDBIni) Then
						DBIni = Me.ReadAllText(GeODinDBIni)
					Else
						Try
							DBIni = Me.ReadAllText(GeODinDBIni)
						Catch ex As Exception
							' An unreadable file gives empty text, so that database gets no
							' ADOConnection match and is left out of the result.
							DBIni = ""
						End Try
					End If
					eRe = "(^|\n)ADOConnection[ \t]*?=[ \t]*?(?<val>\S[ \S]*?)(\r|$)"
					eMatch = Regex.Match(DBIni, eRe, RegexOptions.IgnoreCase Or RegexOptions.Compiled)

					If eMatch.Success Then
						' A database name listed twice makes Add throw ArgumentException.
						DatNameList.Add(db, eMatch.Groups("val").Value.ToString)
					End If
				Next
			End If
			Return DatNameList
		End Get
	End Property

	Private Function DetectFileEncoding(ByVal FileName As String) As Encoding

		'FileName = the full filename of the file to test
		Dim ReturnFileEncoding As Encoding = Encoding.Default

		'Create a buffer that hosts the first entries of the file
		Dim FileBuf(4) As Byte

		'Fill the file head into the buffer
		Dim fs As New FileStream(FileName, FileMode.Open, FileAccess.Read)
		' Reads up to four bytes into the five-element buffer. A shorter file leaves the remaining
		' bytes zero.
		fs.Read(FileBuf, 0, 4)
		fs.Close()

		'Detect the correct encoding
		If FileBuf(0) = 239 AndAlso FileBuf(1) = 187 AndAlso FileBuf(2) = 191 Then
			ReturnFileEncoding = System.Text.Encoding.UTF8
		ElseIf FileBuf(0) = 254 AndAlso FileBuf(1) = 255 Then
			ReturnFileEncoding = System.Text.Encoding.Unicode
		ElseIf FileBuf(0) = 0 AndAlso FileBuf(1) = 0 AndAlso FileBuf(2) = 254 AndAlso FileBuf(3) = 255 Then
			ReturnFileEncoding = System.Text.Encoding.UTF32
		ElseIf FileBuf(0) = 43 AndAlso FileBuf(1) = 47 AndAlso FileBuf(2) = 118 Then
			ReturnFileEncoding = System.Text.Encoding.UTF7
		End If

		Return ReturnFileEncoding
	End Function

	Private Function ReadAllText(ByVal FileName As String) As String
		Try
			Dim fn As String
			Dim enc As Encoding
			fn = FileName
			enc = DetectFileEncoding(fn)
			Return My.Computer.FileSystem.ReadAllText(fn, enc)
		Catch ex As System.Exception
			Throw ex
		End Try
	End Function

	''' <summary>
	''' Returns True only when the file can be opened for reading.
	''' </summary>
	Private Function FileExists(ByVal FullFileName As String) As Boolean
		Try
			Dim fs As New System.IO.StreamReader(FullFileName)
			fs.Close()
			FileExists = True
		Catch
			FileExists = False
		End Try
	End Function
End Class
