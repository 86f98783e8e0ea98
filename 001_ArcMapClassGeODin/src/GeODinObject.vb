' Connects an ArcMap extension to the GeODin COM server and drives it from the current map
' selection. The outer class is a single shared instance registered by its constructor.
' ComObjectInitialize decides whether to attach to a running server or start one, ComObjectGet
' polls the server until it returns licence text, and ComObjectLicence checks that text before the
' state becomes Connected. ComToolBase and ComToolGetImage read the selected features of a flagged
' layer into FKey records and pass their IDs to the server, either to select objects or to render
' one image per feature. FKey then places each rendered picture on a graphics layer, and most
' server calls fail unless the state is Connected.
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Text.RegularExpressions

Imports System.Linq.Enumerable

Imports geodin

Imports ESRI.ArcGIS.ArcMapUI

Imports System.IO
Imports System.Drawing

Imports ESRI.ArcGIS.Framework


Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase

Imports ESRI.ArcGIS.esriSystem

Imports ArcMapClassGeODin.Fg
Imports ArcMapClassGeODin.Fg.Common
Imports ArcMapClassGeODin.Fg.ArcGIS
Imports ArcMapClassGeODin.Fg.ArcObjectsLib

Public Class GeODinObject
#Region " Class Members "

  ''' <summary>
  ''' Shared instance set by each New and returned by GetGeODinObject. ComToolBase reads it in its
  ''' constructor, so the outer object must exist before any tool is built, or the tool's mGdObject
  ''' stays Nothing.
  ''' </summary>
  Private Shared sGeODinObject As GeODinObject

  ''' <summary>
  ''' The ProgID is used twice: TypeFromProgID looks it up by reflection to tell whether the server
  ''' is installed, and ComObjectGet passes it to GetObject or CreateObject.
  ''' </summary>
  Private Const mcObjectName As String = "geodin.GeODinApplication"
  ''' <summary>
  ''' HKEY_CURRENT_USER subkey read on every access by RegHandle, RegBuild and RegRootDir; nothing
  ''' is cached.
  ''' </summary>
  Private Const mcObjectHKey As String = "Software\GeODin-System\System"

  Private Const mcGeODinINI As String = "geodin.ini"

  ''' <summary>
  ''' Default timeout in seconds. It is also the divisor for the polling step in ComObjectGet: a
  ''' timeout of 300 gives 300 \ 100 = 3 seconds per wait, and any timeout below 100 gives 1 second.
  ''' </summary>
  Private Const mcComTimeOut As Int32 = 100 ' Sekunden

  ''' <summary>
  ''' The ComState getter re-probes the registry only while this is below Connected. Once it is
  ''' Connected, only ComObjectReset or ComObjectGet change it.
  ''' </summary>
  Private _ComState As enumComState
  Private _ComObject As geodin.GeODinApplication
  Private _ComLicInf As LicenceInfo
  Private _ComLicDNo As String
  Private _ComTimeOut As Int32

  Private _Method As enumMethod

  Private mAppHWnd As IntPtr

  ''' <summary>
  ''' Result code and message of the last SelectLocation, SelectObject or CreateObjectSelection
  ''' call; both are overwritten on each failing call.
  ''' </summary>
  Private mComExcVal As Integer
  Private mComExcMsg As String


  Private mMxDocument As IMxDocument
  Private mExtension As GeODinExtension

  ''' <summary>
  ''' A feature layer counts as a GeODin layer when one of its layer extensions is a property set
  ''' whose property with this name equals the GUID below, compared case-insensitively.
  ''' </summary>
  Private mGeODinLyrProp As String = "XtnID"
  Private mGeODinLyrGUID As String = "{ac660986-ea87-491d-a777-5a5aa3000ad4}"

#End Region

  ''' <summary>
  ''' ComState and ComObjectReset compare these values with "&lt;", so their numeric order matters:
  ''' NotAvailable &lt; Available &lt; Running &lt; Connected.
  ''' </summary>
  Public Enum enumComState As Int32
    NotAvailable = 0
    Available = 1
    Running = 2
    Connected = 4
    Undefined = 8
  End Enum

  ''' <summary>
  ''' These values are passed as MethID. ComToolBase.Execute sends only 1 to 5 to the server's
  ''' ExecuteMethodParams; 5 also requires at least two selected features.
  ''' </summary>
  Public Enum enumMethod As Int32
    Keine = 0
    Datenerfassung = 1
    GrafikBearbeiten = 2
    MesswerteBearbeiten = 3
    GrafikdateOeffnen = 4
    ProfilschnittStarten = 5
    LageplanStarten = 6
    DokumentVoransicht = 7
    DokumentOeffnen = 8
    MesswerteImportieren = 12
    GrafikBerichtDrucken = 13
    PluginStarten = 14
  End Enum

  ''' <summary>
  ''' Parses the server's multi-line licence text: the value after the colon on the first line is
  ''' the build, on the second the dongle, and every line starting with "-" is one licensed module.
  ''' The type converter lets a property grid show it as an expandable entry.
  ''' </summary>
  <System.ComponentModel.TypeConverter(GetType(LicenceInfoTypeConverter))> _
  Public Class LicenceInfo
#Region " Class Members "
    Private _LicStr As String
    Private _LicInf As String()
    Private _LicKey As String

    Private _Build As String
    Private _Dongle As String

    Private _Level As List(Of String)

#End Region
#Region " Properties...  "

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Key() As String
      Get
        Return _LicKey
      End Get
    End Property

    Public ReadOnly Property Build() As String
      Get
        Return _Build
      End Get
    End Property

    Public ReadOnly Property Dongle() As String
      Get
        Return _Dongle
      End Get
    End Property

    ''' <summary>
    ''' Joins the module names with commas. Levels "A" and "B" give " A, B,", which TrimEnd(",") and
    ''' Trim turn into "A, B"; with no levels the result is "".
    ''' </summary>
    Public ReadOnly Property Modules() As String
      Get
        Dim sModule As String = ""
        For Each s In _Level
          sModule &= String.Format(" {0},", s)
        Next
        Modules = sModule.TrimEnd(",").Trim

      End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Level() As List(Of String)
      Get
        Return _Level
      End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Version() As String
      Get
        Version = String.Format("Build: {0}; Modules: {1}", _Build, Modules)
      End Get
    End Property

#End Region
#Region " New(details) "

    Sub New(ByVal aLicenceInfo As String)
      ' Kept only for ToString. Line breaks become commas, so the whole text fits on one line.
      _LicStr = Replace(aLicenceInfo, vbCrLf, ",")

      _LicInf = Split(aLicenceInfo, vbCrLf)

      ' Casual works only on its argument, so it can run before _Build and _Dongle are set.
      _LicKey = Casual(aLicenceInfo, vbCrLf)

      _Build = IIf(_LicInf.Length < 1, "", _LicInf(0))
      _Dongle = IIf(_LicInf.Length < 2, "", _LicInf(1))

      ' Takes the first run of word characters after a colon and optional spaces. "Build:
      ' A1230415" yields "A1230415"; a line without a colon is kept whole.
      Dim mtch As Match = Regex.Match(_Build, "([.^:]*):(\s*)(?<val>\w+)", RegexOptions.IgnoreCase)
      _Build = IIf(mtch.Success, mtch.Groups("val").Value, _Build).ToString

      mtch = Regex.Match(_Dongle, "([.^:]*):(\s*)(?<val>\w+)", RegexOptions.IgnoreCase)
      _Dongle = IIf(mtch.Success, mtch.Groups("val").Value, _Dongle).ToString

      _Level = New List(Of String)

      ' Each module is a line that starts with "-", then optional spaces, then letters, digits,
      ' underscores, spaces, hyphens or slashes. With CRLF text, "\r\n- Image Server\r\n" yields
      ' "Image Server" because the match stops at the carriage return.
      mtch = Regex.Match(aLicenceInfo, "(?:(\n-\s*)(?<val>[-/ \w]+))", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
      Do While mtch.Success
        _Level.Add(mtch.Groups("val").Value)
        mtch = mtch.NextMatch
      Loop

    End Sub

    Public Overrides Function ToString() As String
      Return _LicStr
    End Function

#End Region
#Region " Function "

    ''' <summary>
    ''' Returns True when aBuild is not newer than the licensed build. Both are rewritten as year,
    ''' month, number and compared as strings: aBuild "A1230415" becomes "1504123", and a stored
    ''' "B0070116" becomes "1601007". Since "1504123" &lt;= "1601007", the result is True. Throws if
    ''' either value lacks the letter-plus-seven-digits form.
    ''' </summary>
    Public Function BuildEG(ByVal aBuild As String) As Boolean
      Const cComPattern As String = "(?<cz>\w{1})(?<no>\d{3})(?<mm>\d{2})(?<yy>\d{2})"
      Const cComReplace As String = "${yy}${mm}${no}"

      Dim argMatch As Match = Regex.Match(aBuild, cComPattern, RegexOptions.IgnoreCase)
      Dim infMatch As Match = Regex.Match(_Build, cComPattern, RegexOptions.IgnoreCase)

      If Not argMatch.Success Then Throw New ArgumentException(String.Format("Argument aBuild »{0}« ist keine GeODin-Buildnummer!", aBuild))
      If Not infMatch.Success Then Throw New ApplicationException(String.Format("GeODin-Buildnummer der LicenceInfo »{0}« entspricht nicht der Definition !", _Build))

      BuildEG = Regex.Replace(aBuild, cComPattern, cComReplace) <= Regex.Replace(_Build, cComPattern, cComReplace)

    End Function

#End Region
#Region " Friend "

    ''' <summary>
    ''' Skips the first colon value by starting at index 1 and taking NextMatch, so it uses the
    ''' second "label: value" pair. If there is none, it uses the second piece of the text split on
    ''' Delimiter. The result is reversed: "XY12" is stored as "21YX", and GetHash reverses it back.
    ''' </summary>
    Private Function Casual(ByVal Expression As String, Optional ByVal Delimiter As String = " ") As String
      Dim sCompiled As New Regex("([.^:]*):(\s*)(?<val>\w+)")
      Dim secMatch As Match = sCompiled.Match(Expression, 1).NextMatch
      Casual = StrReverse(IIf(secMatch.Success, secMatch.Groups("val").Value, Split(Expression, Delimiter)(1).ToString.Trim))

    End Function

#End Region
  End Class

  ''' <summary>
  ''' Lets a property grid expand LicenceInfo into its browsable properties (Build, Dongle, Modules)
  ''' and show a one-line summary.
  ''' </summary>
  Public Class LicenceInfoTypeConverter
    Inherits System.ComponentModel.ExpandableObjectConverter

    Public Overloads Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean

      Return MyBase.CanConvertFrom(context, sourceType)

    End Function

    Public Overloads Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean

      ' For LicenceInfo as the destination, ConvertTo returns the summary string, not a
      ' LicenceInfo object.
      If destinationType Is GetType(LicenceInfo) Then
        Return True
      End If

      Return MyBase.CanConvertTo(context, destinationType)

    End Function

    Public Overloads Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object

      ' Any text the LicenceInfo constructor cannot parse falls through to the base converter's
      ' behaviour.
      Try
        Dim li As New LicenceInfo(value)
        Return li

      Catch ex As Exception
      End Try

      Return MyBase.ConvertFrom(context, culture, value)

    End Function

    Public Overloads Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object

      If destinationType Is GetType(LicenceInfo) AndAlso TypeOf value Is LicenceInfo Then
        Dim licinf As LicenceInfo = DirectCast(value, LicenceInfo)

        ' {0} is a comma, so the result reads "Build: B, Dongle: D, Modules: M1, M2".
        Return String.Format("Build: {1}{0} Dongle: {2}{0} Modules: {3}", _
                             ",", licinf.Build, licinf.Dongle, licinf.Modules)

      End If

      Return MyBase.ConvertTo(context, culture, value, destinationType)

    End Function

  End Class


  ''' <summary>
  ''' One tool entry shown to the user. The descriptor number builds the resource keys for name and
  ''' text, the type flags choose between a single-object hotlink and a selection-based call, and
  ''' MethID chooses which server method Execute runs afterwards.
  ''' </summary>
  Public Class ComToolBase
    Implements IComTool

#Region " Class Members "
    Private _Type As enumComToolType

    Private _Desc As Int32

    Private _Name As String
    Private _Text As String
    Private _Layout As String

    Private _MethID As Int32
    Private _MethSubID As Int32

    Protected mGdObject As GeODinObject
    Protected mQry As GeODinQuery
    Protected mKeyList As List(Of GeODinObject.FKey)

#End Region
#Region " New(details) "
    Public Sub New(ByVal aDesc As Int32, ByVal aType As enumComToolType,
                   ByVal aMethID As Int32, ByVal aMethSubID As Int32)

      _Desc = aDesc

      ' Four hex digits: descriptor &H12 gives "comToolName_0012". The same suffix is used for the
      ' text resource key below.
      _Name = "comToolName_" & _Desc.ToString("X4")

      _Type = aType

      _MethID = aMethID
      _MethSubID = aMethSubID

      _Text = gGeODin.GetResTerm("comToolText_" & _Desc.ToString("X4"))
      ' If no text resource exists for the descriptor, the label falls back to "GeODin Tool 0012".
      _Text = IIf(_Text IsNot Nothing, _Text, "GeODin Tool " & _Desc.ToString("X4"))

      mGdObject = GeODinObject.GetGeODinObject()

    End Sub
#End Region

    Protected Friend ReadOnly Property XtnID() As String
      Get
        Return CType(GeODinBase.Item.ExtensionUID, IUID).Value.ToString
      End Get
    End Property

    Friend Overridable ReadOnly Property IsAvailable() As Boolean Implements IComTool.IsAvailable
      Get
        Return True
      End Get
    End Property

    Friend Property Type() As enumComToolType Implements IComTool.Type
      Get
        Return _Type
      End Get
      Set(ByVal Value As enumComToolType)
        _Type = Value
      End Set
    End Property

    Friend ReadOnly Property Group() As String Implements IComTool.Group
      Get
        ' The flags are tested with a bitwise And, so a type with both flags set is reported as a
        ' hotlink tool.
        If _Type And enumComToolType.ToolHotlink Then : Return "Hotlink Tool"
        ElseIf _Type And enumComToolType.ToolSelection Then : Return "Selection Tool"
        End If

        Return "COM-Tool"

      End Get
    End Property

    Friend Property Name() As String Implements IComTool.Name
      Get
        Return _Name
      End Get
      Set(ByVal value As String)
        _Name = value
      End Set
    End Property

    Friend ReadOnly Property Text() As String Implements IComTool.Text
      Get
        Return _Text
      End Get
    End Property

    Friend Property Layout() As String Implements IComTool.Layout
      Get
        Return _Layout
      End Get
      Set(ByVal value As String)
        _Layout = value
      End Set
    End Property

    ''' <summary>
    ''' The layout path is checked on disk on every read, so the result changes as soon as the file
    ''' appears or disappears.
    ''' </summary>
    Friend ReadOnly Property GloExclamation() As Int16 Implements IComTool.GloExclamation
      Get

        ' -1 kein GLOString - kein Ausrufezeichen  
        '  0 GLOString - gefunden - kein Ausrufezeichen
        '  1 GLOString - leer     - Ausrufezeichen
        '  2 GLOString - !gefunden- Ausrufezeichen

        If (Me.Type And enumComToolType.GloRequired) = 0 Then : GloExclamation = -1
        ElseIf Me.Layout = "" Then : GloExclamation = 1
        ElseIf New FileInfo(Me.Layout).Exists Then : GloExclamation = 0
        Else : GloExclamation = 2
        End If

      End Get
    End Property

    Friend Property MethID() As Int32 Implements IComTool.MethID
      Get
        Return _MethID
      End Get
      Set(ByVal value As Int32)
        _MethID = value
      End Set
    End Property

    Friend Property MethSubID() As Int32 Implements IComTool.MethSubID
      Get
        Return _MethSubID
      End Get
      Set(ByVal value As Int32)
        _MethSubID = value
      End Set
    End Property

    ''' <summary>
    ''' Errors are shown in a message box instead of being raised, and the return value is 0 in
    ''' every path. The steps run in this order: read the query and the selected keys, make the
    ''' selection in the server, bring the server to the front, then run the method.
    ''' </summary>
    Friend Overridable Function Execute(ByRef aFLayer As IFeatureLayer) As Integer Implements IComTool.Execute

      Dim lMsgTyp As MsgBoxStyle
      Dim lWndHndl As IntPtr

      Dim nSetVal As System.Int32
      Dim lComVal As Int32 = 0

      Try

        ' mQry must be set before SetKeyList, because SetKeyList looks up the ID field names
        ' through mQry.
        mQry = GeODinQuery.GetQryFromFLayer(aFLayer)
        mKeyList = SetKeyList(aFLayer)

        If (_Type And enumComToolType.ToolHotlink) Then
          ' A hotlink uses only the first selected feature. An empty selection makes Item(0)
          ' throw, and the catch shows that error; LocID is converted from string to Int32 here.
          nSetVal = mGdObject.SelectObject(mQry, mKeyList.Item(0).PrjID, CType(mKeyList.Item(0).LocID, Int32), mKeyList.Item(0).InvID)

        ElseIf (_Type And enumComToolType.ToolSelection) Then

          ' A profile (method 5) needs at least two selected objects; otherwise the resource
          ' message is raised before the server is called.
          Select Case _MethID
            Case 5 ' enumGeODinExtension.ProfilschnittStarten
              If mKeyList.Count < 2 Then
                Throw New ApplicationException(gGeODin.GetResTerm("comToolMsg_0024001"))
              End If
          End Select

          nSetVal = mGdObject.CreateObjectSelection(mQry, mKeyList)

        End If

        ' The window that was in front before is remembered, so the catch can bring it back if the
        ' server call fails.
        lWndHndl = mGdObject.ComObjectToTop

        ' Methods 1, 3 and 5 take no argument, while 2 and 4 pass the layout file. For -1 and 0 no
        ' method runs, and nSetVal keeps the result of the selection call above.
        Select Case _MethID
          Case 1, 3, 5 ' enumGeODinExtension.Datenerfassung, enumGeODinExtension.MesswerteBearbeiten, enumGeODinExtension.ProfilschnittStarten
            nSetVal = mGdObject._ComObject.ExecuteMethodParams(_MethID, "")
          Case 2, 4 ' enumGeODinExtension.GrafikBearbeiten, enumGeODinExtension.GrafikdateOeffnen
            nSetVal = mGdObject._ComObject.ExecuteMethodParams(_MethID, _Layout)
          Case -1 ' update
          Case 0 ' exec lib
        End Select

        ' For the profile method a result of 1 means the user broke off, which gets its own
        ' resource message with the tool text.
        If MethID = 5 AndAlso 1 = nSetVal Then
          'geodin.modErrors.enumErrorsEXT.exERRORAppUserBreak
          Throw New ApplicationException(String.Format(gGeODin.GetResTerm("comToolMsg_0024002"), vbCrLf, Text))
        End If

        ' Any other non-zero result is reported with the server's own exception message. MethID 0
        ' and -1 skip this check.
        If MethID > 0 AndAlso 0 <> nSetVal Then
          Throw New ApplicationException(mGdObject._ComObject.ExceptionMsg)
        End If

      Catch ex As Exception

        ' lWndHndl is still zero when the failure happened before ComObjectToTop, so nothing is
        ' restored in that case.
        If lWndHndl <> IntPtr.Zero Then
          SetForegroundWindow(lWndHndl)
        End If

        lMsgTyp = MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation

        MsgBox(ex.Message, lMsgTyp, gGeODin.GetResTitle(, Text))

      End Try

      Execute = lComVal

    End Function

    ''' <summary>
    ''' Builds one FKey per selected feature in selection-set order, holding its OID as text, a
    ''' clone of its shape and its display-field string. Project, location and inventory IDs are
    ''' filled only when the query's field exists in the feature class; otherwise they stay Nothing.
    ''' </summary>
    Protected Function SetKeyList(ByVal pTopGeODinLayerWithSelection As IFeatureLayer) As List(Of GeODinObject.FKey)

      Dim lGeoFeatureLayer As IFeatureLayer2
      Dim lDisplayString As IDisplayString
      Dim lDisplayStr As String

      Dim lFeatureClass As IFeatureClass

      Dim lFCrsr As IFeatureCursor
      Dim lFtur As IFeature

      Dim lOID As Int32
      Dim lShp As Int32

      Dim lPrjID As Int32
      Dim lLocID As Int32
      Dim lInvID As Int32

      Dim lGeODinSelectionSet As ISelectionSet
      Dim lFSelect As IFeatureSelection

      Dim lRtrnValue As List(Of GeODinObject.FKey)

      Dim lFKey As GeODinObject.FKey

      lRtrnValue = New List(Of GeODinObject.FKey)
      lFeatureClass = pTopGeODinLayerWithSelection.FeatureClass

      lGeoFeatureLayer = pTopGeODinLayerWithSelection
      lDisplayString = pTopGeODinLayerWithSelection
      lDisplayStr = lGeoFeatureLayer.DisplayField

      ' FindField returns -1 for a missing field; the checks inside the loop rely on that.
      lOID = lFeatureClass.FindField(lFeatureClass.OIDFieldName)
      lShp = lFeatureClass.FindField(lFeatureClass.ShapeFieldName)
      lPrjID = lFeatureClass.FindField(mQry.FieldNames(GeODinDatabase.EnumFieldName.PrjID))
      lLocID = lFeatureClass.FindField(mQry.FieldNames(GeODinDatabase.EnumFieldName.LocID))
      lInvID = lFeatureClass.FindField(mQry.FieldNames(GeODinDatabase.EnumFieldName.InvID))

      lFSelect = DirectCast(pTopGeODinLayerWithSelection, IFeatureSelection)

      ' Get Selectionset -
      With lFSelect.SelectionSet
        ' Start Search-
        .Search(Nothing, False, lFCrsr)

        lFtur = lFCrsr.NextFeature()
        Do Until lFtur Is Nothing
          ' The shape is cloned in FKey's constructor, so projecting a key later leaves the
          ' feature's geometry unchanged.
          lFKey = New GeODinObject.FKey(CStr(lFtur.Value(lOID)), lFtur.Shape)
          lFKey.DName = lDisplayString.FindDisplayString(lFtur)

          If lPrjID > -1 Then : lFKey.PrjID = lFtur.Value(lPrjID).ToString : End If
          If lLocID > -1 Then : lFKey.LocID = lFtur.Value(lLocID).ToString : End If
          If lInvID > -1 Then : lFKey.InvID = lFtur.Value(lInvID).ToString : End If

          lRtrnValue.Add(lFKey)

          lFtur = lFCrsr.NextFeature()
        Loop

      End With

      SetKeyList = lRtrnValue

    End Function
  End Class

  ''' <summary>
  ''' Renders one server image per selected feature and places them as picture elements in a new
  ''' graphics sublayer of the focus map, projected into the map's spatial reference. The settings
  ''' dialog receives this tool through its Tag and sets the Friend Param fields before rendering
  ''' starts.
  ''' </summary>
  Public Class ComToolGetImage
    Inherits ComToolBase

#Region " Class Members "

    Private mCnt As Integer
    Private mParamDelimiter As Char = ";"
    ''' <summary>
    ''' A non-empty value makes Execute create a fresh temporary directory on every run and add an
    ''' OutFileName line to the script. The GetImage overloads then return file paths instead of the
    ''' server's return value.
    ''' </summary>
    Private mTmpDir As String = "#"

    Private mMap As IMap

    Friend LyrName As String
    Friend OutPageCount As Integer

    Friend ParamGlxVersion As String = ""
    Friend ParamGlxScale As String = CStr(0)
    Friend ParamGlxPageNo As Integer = 1

    Friend ParamImgType As Integer = 21
    Friend ParamImgResolution As Integer = 0
    Friend ParamImgCompression As Integer = 50

    ''' <summary>
    ''' Size, anchor and offsets used by InsertImage when placing each picture, in the units of the
    ''' spatial reference the pictures are placed in. GetParams records them in the layer
    ''' description.
    ''' </summary>
    Friend ParamGraSize As Double = 100.0
    Friend ParamGraAnchorPnt As esriAnchorPointEnum = esriAnchorPointEnum.esriTopLeftCorner
    Friend ParamGraXOffset As Double = 0.0
    Friend ParamGraYOffset As Double = 0.0

#End Region

    Friend ReadOnly Property Map() As IMap
      Get
        Return mMap
      End Get
    End Property

#Region " New ... "

    Public Sub New(ByVal aDesc As Int32, ByVal aMethID As Int32)
      MyBase.New(aDesc, enumComToolType.ToolSelection, aMethID, 0)
    End Sub

#End Region

    ''' <summary>
    ''' Offered when the licence lists the "Image Server" module or when the literal build passed to
    ''' BuildEG is not newer than the licensed build. BuildEG throws if the licensed build does not
    ''' have the expected form.
    ''' </summary>
    Friend Overrides ReadOnly Property IsAvailable() As Boolean
      Get

        If mGdObject.ComLicInf.Level.Contains("Image Server") Then : Return True
        ElseIf mGdObject.ComLicInf.BuildEG("G2310712") Then : Return True
        Else : Return False
        End If

      End Get
    End Property

    Friend ReadOnly Property QryName()
      Get
        Return mQry.Name
      End Get
    End Property

    ''' <summary>
    ''' Steps: read the query and keys, ask for settings in the dialog, render an image per key into
    ''' the temporary directory, add a graphics sublayer, project the key shapes, insert the
    ''' pictures and refresh. A cancel or an empty selection ends the run silently; if anything
    ''' fails after the sublayer was added, the sublayer is removed again.
    ''' </summary>
    Friend Overrides Function Execute(ByRef aFLayer As IFeatureLayer) As Int32

      Dim lMapDoc As IMapDocument = DirectCast(GeODinModule.gGeODin.Application.Document, IMapDocument)

      Dim lGeoTransi As IGeoTransformation
      Dim lGeoTransd As esriTransformDirection

      Dim lMap As IMap
      Dim lMappingSR As ISpatialReference

      Dim lOutSizeDlg As frmComToolGetImage

      Dim lCmpGrpLyr As ICompositeGraphicsLayer2
      Dim lGrphcLyr As IGraphicsLayer
      Dim lLayerPros As ILayerGeneralProperties

      mMap = DirectCast(lMapDoc.ActiveView, IActiveView).FocusMap

      mQry = GeODinQuery.GetQryFromFLayer(aFLayer)
      mKeyList = SetKeyList(aFLayer)

      Try

        ' The message "Exception Occured" is used as a silent-abort marker: the catch shows no
        ' second message box for it.
        If mKeyList.Count = 0 Then
          MsgBox(gGeODin.GetResTerm("comToolMsg_0020001"), _
                 MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, gGeODin.GetResTitle(, Text))
          Throw New ApplicationException("Exception Occured")
        End If

        ' Fills the transformation direction and the geographic transformation by reference. The
        ' transformation stays Nothing when none applies, which selects the projection branch
        ' further down.
        Call modArcGIS.FindGeoTransformation(mMap, aFLayer, lGeoTransd, lGeoTransi)

        ' The dialog opens at the top-left corner of the active map view.
        Dim lFormBounds As System.Drawing.Rectangle = GeODinModule.gGeODin.GetActiveViewRectangle

        lOutSizeDlg = New frmComToolGetImage

        lOutSizeDlg.Help.HelpNamespace = GeODinModule.gGeODin.GetResHelp()

        lOutSizeDlg.Text = GeODinModule.gGeODin.GetResTitle(, Text)
        ' GetHicon creates an unmanaged icon handle. It is freed with DestroyIcon only after the
        ' dialog that used it has been disposed.
        Dim lHIcon As IntPtr = My.Resources.cmdComToolSelection_16.GetHicon
        lOutSizeDlg.Icon = Drawing.Icon.FromHandle(lHIcon)
        lOutSizeDlg.ShowIcon = True

        lOutSizeDlg.Tag = Me

        lOutSizeDlg.StartPosition = FormStartPosition.Manual

        lOutSizeDlg.Left = lFormBounds.Left
        lOutSizeDlg.Top = lFormBounds.Top

        Dim lDlgResult As DialogResult = lOutSizeDlg.ShowDialog
        lOutSizeDlg.Dispose()
        DestroyIcon(lHIcon)

        If Not lDlgResult = DialogResult.OK Then
          Throw New ApplicationException("Exception Occured")
        End If

        ' A new uniquely named directory under the extension's temp path is created on each run,
        ' so image files from earlier runs are never overwritten.
        If mTmpDir <> "" Then
          mTmpDir = "anGetImage_" & Path.GetRandomFileName()
          mTmpDir = Path.Combine(GeODinModule.gGeODin.TempPath, mTmpDir)
          Directory.CreateDirectory(mTmpDir)
        End If

        ' GetImage for all Keys
        mCnt = 0

        ' The template keeps literal {0}, {1} and {2} placeholders, which GetImage fills with
        ' String.Format per key as InvID, output file and hash. Braces in the layout, version,
        ' database name, user or password are doubled so that second Format call keeps them
        ' literal.
        Dim lComParams As String = ComParamsBuild()
        ' The returned file path goes into the key's Tag, which InsertImage later loads as the
        ' picture.
        For Each lKey As FKey In mKeyList
          lKey.Tag = GetImage(lKey.InvID, lComParams)
        Next

        ' Add graphic_layer for geometry
        lCmpGrpLyr = CType(mMap.BasicGraphicsLayer, ICompositeGraphicsLayer2)
        ' The sublayer gets the name the dialog set in LyrName. The catch deletes it by that same
        ' name.
        lGrphcLyr = lCmpGrpLyr.AddLayer(LyrName, aFLayer)

        lLayerPros = CType(lGrphcLyr, ILayerGeneralProperties)
        ' The layer description stores the query, layout and placement settings as text produced
        ' by GetParams.
        lLayerPros.LayerDescription = GetParams()

        ' There are three cases: equal references need no projection; without a geographic
        ' transformation each non-empty shape is projected directly; with one, ProjectEx applies
        ' it.
        If CompareSpatialReferences(mQry.SpatialReference, mMap.SpatialReference) Then
          lMappingSR = mQry.SpatialReference
        Else
          If lGeoTransi Is Nothing Then
            lMappingSR = mQry.SpatialReference
            ' Each call changes the key's cloned shape in place. lMappingSR ends as the reference
            ' of the last projected shape, and stays the query's reference if every shape is
            ' empty.
            For Each lKey As FKey In mKeyList.FindAll(Function(aFKey As FKey) Not aFKey.ShapeIsEmpty)
              lMappingSR = lKey.Project(mQry.SpatialReference, mMap.SpatialReference)
            Next
          Else
            ' Both references are read as projected coordinate systems; either is Nothing when the
            ' system is geographic.
            Dim lTargetPCS As IProjectedCoordinateSystem5 = TryCast(mMap.SpatialReference, IProjectedCoordinateSystem5)
            Dim lSourcePCS As IProjectedCoordinateSystem5 = TryCast(mQry.SpatialReference, IProjectedCoordinateSystem5)
            Dim lTransSR As ISpatialReference3
            Dim lOrgnlSR As ISpatialReference3

            lGeoTransi.GetSpatialReferences(lOrgnlSR, lTransSR)

            ' ProjectEx leaves empty shapes untouched, so all keys can be passed without
            ' filtering.
            lMappingSR = mMap.SpatialReference
            For Each lKey As FKey In mKeyList
              lKey.ProjectEx(mQry.SpatialReference, lMappingSR, lGeoTransd, lGeoTransi)
            Next

          End If
        End If

        For Each lKey As FKey In mKeyList
          lKey.InsertImage(lMappingSR, lGrphcLyr, ParamGraSize, ParamGraAnchorPnt, ParamGraXOffset, ParamGraYOffset)
        Next

        lMapDoc.ActiveView.Refresh()

      Catch ex As Exception

        If lGrphcLyr IsNot Nothing Then
          lCmpGrpLyr.DeleteLayer(LyrName)
        End If

        If ex.Message <> "Exception Occured" Then
          MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, gGeODin.GetResTitle(, Text))
        End If

      End Try

      Execute = 0

    End Function

    ''' <summary>
    ''' Builds the server script as text. The [Params] section holds EXECUTE, LAYOUT, PageNumber,
    ''' Scale, VersionName, an optional OutFileName and ArcGeODin; it is followed by the [Database],
    ''' [Objects] and [Image] sections. Placeholders passed as Format arguments, such as "{1}" in
    ''' the OutFileName line, are inserted verbatim because arguments are not parsed again.
    ''' </summary>
    Private Function ComParamsBuild()

      Dim lScript As String
      Dim lExecute As String

      lExecute = "ProducePortalImage"

      lScript = "[Params]"

      lScript &= String.Format("{0}EXECUTE={1}{0}LAYOUT={2}{0}PageNumber={3}{0}Scale={4}{0}VersionName={5}", _
                               vbCrLf, lExecute, EscBraces(Layout), ParamGlxPageNo, ParamGlxScale, EscBraces(ParamGlxVersion), "{1}")

      lScript += IIf(mTmpDir = "", "", _
                     String.Format("{0}OutFileName={1}", vbCrLf, "{1}"))

      lScript &= String.Format("{0}ArcGeODin={1}", vbCrLf, "{2}")

      lScript &= String.Format("{0}[Database]{0}Name={1}{0}Username={2}{0}Password={3}", _
                               vbCrLf, EscBraces(mQry.Database.Name), EscBraces(mQry.Database.AppUsr), EscBraces(mQry.Database.AppPwd))

      lScript &= String.Format("{0}[Objects]{0}ObjectID1={1}", vbCrLf, "{0}")

      lScript &= String.Format("{0}[Image]{0}ImageType={1}{0}Resolution={2}{0}Compression={3}", _
                               vbCrLf, ParamImgType, ParamImgResolution, ParamImgCompression)

      ComParamsBuild = lScript

    End Function

    ''' <summary>
    ''' "a{b}" becomes "a{{b}}", which the later String.Format in GetImage turns back into "a{b}".
    ''' </summary>
    Private Function EscBraces(ByVal aText As String) As String
      Return Replace(Replace(aText, "{", "{{"), "}", "}}")
    End Function

    ''' <summary>
    ''' Returns CRLF-separated lines, each a key, "=" and values joined by mParamDelimiter. INF
    ''' holds "ArcGeODin.&lt;tool name&gt;" and the current time in sortable format, QRY the query
    ''' name and GUID, SRN the reference name, GLO the layout, and GRA size, anchor and both
    ''' offsets. The first line has no leading break because its {0} is an empty string.
    ''' </summary>
    Private Function GetParams() As String

      Dim lParams As String = ""

      ' INF
      lParams &= String.Format("{0}{2}={3}.{4}{1}{5:s}", "", mParamDelimiter, "INF", "ArcGeODin", Name, Date.Now)

      ' QRY
      lParams &= String.Format("{0}{2}={3}{1}{4}", vbCrLf, mParamDelimiter, "QRY", mQry.Name, mQry.GUID)

      ' SRN
      lParams &= String.Format("{0}{2}={3}", vbCrLf, mParamDelimiter, "SRN", mQry.SpatialReference.Name)

      ' GLO
      lParams &= String.Format("{0}{2}={3}", vbCrLf, mParamDelimiter, "GLO", Layout)

      ' GRA
      lParams &= String.Format("{0}{2}={3}{1}{4}{1}{5}{1}{6}", vbCrLf, mParamDelimiter, "GRA", ParamGraSize, ParamGraAnchorPnt, ParamGraXOffset, ParamGraYOffset)

      GetParams = lParams

    End Function

    Private Sub SetParams(ByVal aParamString As String)

      Dim lParams As String() = Split(aParamString, vbCrLf)

      Dim lPrmMatch As Match

      Dim sSecExpression As New Regex("(\s*)\[(?<sec>\S+)\](\s*)")
      Dim sExpression As New Regex("(\s*)(?<key>\w+)(\s*)=(\s*)(?<val>.+)(\s*)")

      For Each line As String In lParams
        lPrmMatch = sExpression.Match(line)
        If lPrmMatch.Success Then
          Select Case lPrmMatch.Groups("key").Value.ToUpper

            Case "GDB"
              Continue For

            Case "QRY"
              Continue For

            Case "GLO"
              Continue For

            Case "GRA"

          End Select
        End If

      Next

    End Sub

    Private Function GetImage() As Object

      Dim test As String() = Directory.GetFiles("D:\VS10\Projects\ArcMapClassGeODin\ArcMapClassGeODin\temp_emf\", "*.emf")

      If mCnt <= test.Count Then
        GetImage = test(mCnt)
        mCnt += 1
      Else
        Return test(test.Count - 1)
      End If

    End Function

    ''' <summary>
    ''' Calls the server's direct GetImage with database credentials and IDs. The output name pads
    ''' the location to four digits: project "P1", location 7 gives "anP10007.emf". A non-zero
    ''' ExceptionValue is raised with its number and message.
    ''' </summary>
    Private Function GetImage(ByVal aPrjID As String, ByVal aLocID As Int32) As Object

      Dim lOutfileName As String
      Dim lreturn As Object

      Dim lExcString As String
      Dim lExcNumber As Int32

      If mTmpDir = "" Then
        lOutfileName = ""
      Else
        lOutfileName = Path.Combine(mTmpDir, _
                                    String.Format("an{0}{1:D4}.emf", aPrjID, aLocID))
      End If

      lreturn = mGdObject._ComObject.GetImage(mQry.Database.Name, mQry.Database.AppUsr, mQry.Database.AppPwd, aPrjID, aLocID,
                                              ParamGlxVersion, Layout, lOutfileName, ParamImgType, ParamImgResolution, ParamImgCompression, _
                                              ParamGlxScale, ParamGlxPageNo, OutPageCount)

      lExcNumber = mGdObject._ComObject.ExceptionValue
      If lExcNumber = 0 Then
        GetImage = IIf(lOutfileName = "", lreturn, lOutfileName)
      Else
        GetImage = Nothing
        lExcString = mGdObject._ComObject.ExceptionMsg
        Throw New ApplicationException(String.Format("GetImage:: {0}-{1}", lExcNumber, lExcString.ToString))
      End If

    End Function

    ''' <summary>
    ''' Fills the template from ComParamsBuild: {0} becomes the inventory ID, {1} the output file
    ''' and {2} the daily hash. lLevel is sent as 9, and a returned 0 means success. Features that
    ''' share an inventory ID share one file name.
    ''' </summary>
    Private Function GetImage(ByRef aInvID As String, ByVal aParams As String) As Object

      Dim lOutfileName As String
      Dim lreturn As Object

      Dim lExcString As String
      Dim lExcNumber As Int32

      Dim lParams As String
      Dim lLevel As Integer

      If mTmpDir = "" Then
        lOutfileName = ""
      Else
        lOutfileName = Path.Combine(mTmpDir, _
                                    String.Format("an{0}.emf", aInvID))
      End If

      lParams = String.Format(aParams, aInvID, lOutfileName, GetHash(), mGdObject.RegHandle)

      lLevel = 9
      lreturn = mGdObject._ComObject.ProduceData(lParams, lLevel)

      If lLevel = 0 Then
        GetImage = IIf(lOutfileName = "", lreturn, lOutfileName)
      Else
        GetImage = Nothing
        Throw New ApplicationException(String.Format("ProduceData:: {0}-{1}", lLevel, lreturn.ToString))
      End If

    End Function

    ''' <summary>
    ''' Reverses Key back to the order it had in the licence text, then hashes
    ''' "yyyyMMdd-&lt;value&gt;", so the hash changes every calendar day.
    ''' </summary>
    Private Function GetHash() As String

      Dim lTXT As String = StrReverse(mGdObject.ComLicInf.Key)

      GetHash = GetMd5Hash(String.Format("{0}-{1}", Date.Now.ToString("yyyyMMdd"), lTXT))

    End Function

  End Class

  ''' <summary>
  ''' One selected feature: its OID text, a private clone of its shape, its GeODin IDs, a display
  ''' name used as the element name, and a Tag that holds the rendered image path.
  ''' </summary>
  Public Class FKey
    Private _ObjID As String
    Private _Shape As IGeometry

    Private _PrjID As String
    Private _LocID As String
    Private _InvID As String

    Private _DName As String

    Private _Tag As Object

    Public Sub New(ByVal aObjID As String, ByVal aShape As IGeometry)
      _ObjID = aObjID
      _Shape = CloneMe(CType(aShape, ESRI.ArcGIS.esriSystem.IClone))

      DName = aObjID

      Tag = Nothing

    End Sub

    Public ReadOnly Property ObjID() As String
      Get
        Return _ObjID
      End Get
    End Property

    Public ReadOnly Property ShapeIsEmpty() As Boolean
      Get
        Return _Shape.IsEmpty
      End Get
    End Property

    Public Property PrjID() As String
      Get
        Return _PrjID
      End Get
      Set(ByVal value As String)
        _PrjID = value
      End Set
    End Property

    Public Property LocID() As String
      Get
        Return _LocID
      End Get
      Set(ByVal value As String)
        _LocID = value
      End Set
    End Property

    Public Property InvID() As String
      Get
        Return _InvID
      End Get
      Set(ByVal value As String)
        _InvID = value
      End Set
    End Property

    Public Property DName() As String
      Get
        Return _DName
      End Get
      Set(ByVal value As String)
        _DName = value
      End Set
    End Property

    ' Tag - Reserved for Images or other Graphics
    Public Property Tag() As Object
      Get
        Return _Tag
      End Get
      Set(ByVal value As Object)
        _Tag = value
      End Set
    End Property

    ''' <summary>
    ''' Assigns the source reference to the cloned shape, projects it in place and returns the
    ''' reference the shape ends up with.
    ''' </summary>
    Public Function Project(ByRef aFromSR As ISpatialReference,
                            ByVal aToSR As ISpatialReference)

      Dim lTmpGeo As IGeometry2

      lTmpGeo = CType(_Shape, IGeometry2)
      lTmpGeo.SpatialReference = aFromSR

      lTmpGeo.Project(aToSR)

      Project = lTmpGeo.SpatialReference

    End Function

    ''' <summary>
    ''' Like Project but applies the given geographic transformation in the given direction. Empty
    ''' shapes are skipped.
    ''' </summary>
    Public Sub ProjectEx(ByRef aFromSR As ISpatialReference,
                         ByVal aToSR As ISpatialReference,
                         ByVal aDirection As esriTransformDirection,
                         ByRef aGeoTrans As IGeoTransformation)

      Dim lTmpGeo As IGeometry2

      If Not _Shape.IsEmpty Then
        lTmpGeo = CType(_Shape, IGeometry2)
        lTmpGeo.SpatialReference = aFromSR

        lTmpGeo.ProjectEx(aToSR, aDirection, aGeoTrans, False, 0, 0)

      End If
    End Sub

    ''' <summary>
    ''' Adds a stretched picture (aspect ratio not kept) whose placement point is the centre of the
    ''' shape's envelope plus the offsets. Empty shapes add nothing.
    ''' </summary>
    Public Sub GraphicAddToLayer(ByRef aGLayer As IGraphicsLayer,
                                 ByVal aSize As Double,
                                 Optional ByVal aAnchorPnt As esriAnchorPointEnum = esriAnchorPointEnum.esriTopLeftCorner,
                                 Optional ByVal aXOffset As Double = 0, Optional ByVal aYOffest As Double = 0)

      If _Shape.IsEmpty Then : Exit Sub : End If

      Dim lIGCntnr As IGraphicsContainer
      Dim lGeoDtst As IGeoDataset

      Dim lEMFPicElement As IPictureElement3
      Dim lElement As IElement

      Dim lEnvelope As IEnvelope
      Dim lIGeometry As IGeometry

      Dim lXOff As Double
      Dim lYOff As Double

      Dim lWidth As Double
      Dim lHeight As Double

      lIGCntnr = CType(aGLayer, IGraphicsContainer)
      lGeoDtst = CType(aGLayer, IGeoDataset)

      lEMFPicElement = New ESRI.ArcGIS.Carto.EmfPictureElement
      lEnvelope = New ESRI.ArcGIS.Geometry.Envelope

      lEMFPicElement.SavePictureInDocument = True
      lEMFPicElement.MaintainAspectRatio = False

      If TypeOf Tag Is String Then : lEMFPicElement.ImportPictureFromFile(CStr(Tag)) : End If
      lEMFPicElement.QueryIntrinsicSize(lWidth, lHeight)

      Dim lSX As Double
      Dim lSY As Double

      ' The longer intrinsic side is scaled to aSize. For outputs 200 and 100 with size 100, lSY =
      ' 100 and lSX = 50. Below, lSY is the horizontal extent and lSX the vertical one.
      If lWidth < lHeight Then
        lSY = aSize * lWidth / lHeight
        lSX = aSize
      Else
        lSY = aSize
        lSX = aSize * lHeight / lWidth
      End If

      lXOff = ((_Shape.Envelope.XMin + _Shape.Envelope.XMax) / 2) + aXOffset
      lYOff = ((_Shape.Envelope.YMin + _Shape.Envelope.YMax) / 2) + aYOffest

      ' The anchor names the picture corner or edge that sits on the placement point. With
      ' top-left, the envelope runs right from the point by lSY and down by lSX, and any unknown
      ' anchor is treated the same way.
      Select Case aAnchorPnt
        Case esriAnchorPointEnum.esriTopLeftCorner
          lEnvelope.PutCoords(lXOff, lYOff - lSX, lXOff + lSY, lYOff)
        Case esriAnchorPointEnum.esriTopMidPoint
          lEnvelope.PutCoords(lXOff - lSY / 2, lYOff - lSX, lXOff + lSY / 2, lYOff)
        Case esriAnchorPointEnum.esriTopRightCorner
          lEnvelope.PutCoords(lXOff - lSY, lYOff - lSX, lXOff, lYOff)

        Case esriAnchorPointEnum.esriLeftMidPoint
          lEnvelope.PutCoords(lXOff, lYOff - lSX / 2, lXOff + lSY, lYOff + lSX / 2)
        Case esriAnchorPointEnum.esriCenterPoint
          lEnvelope.PutCoords(lXOff - lSY / 2, lYOff - lSX / 2, lXOff + lSY / 2, lYOff + lSX / 2)
        Case esriAnchorPointEnum.esriRightMidPoint
          lEnvelope.PutCoords(lXOff - lSY, lYOff - lSX / 2, lXOff, lYOff + lSX / 2)

        Case esriAnchorPointEnum.esriBottomLeftCorner
          lEnvelope.PutCoords(lXOff, lYOff, lXOff + lSY, lYOff + lSX)
        Case esriAnchorPointEnum.esriBottomMidPoint
          lEnvelope.PutCoords(lXOff - lSY / 2, lYOff, lXOff + lSY / 2, lYOff + lSX)
        Case esriAnchorPointEnum.esriBottomRightCorner
          lEnvelope.PutCoords(lXOff - lSY, lYOff, lXOff, lYOff + lSX)

        Case Else
          lEnvelope.PutCoords(lXOff, lYOff - lSX, lXOff + lSY, lYOff)
      End Select

      lIGeometry = lEnvelope
      lElement = lEMFPicElement
      lElement.Geometry = lIGeometry

      lIGCntnr.AddElement(lElement, 0)

      ' Finaly Release Object
      Call ArcObjectsLib.Release(lEMFPicElement)

    End Sub

    ''' <summary>
    ''' Same placement as GraphicAddToLayer, but the picture keeps its aspect ratio and the element
    ''' gets the given spatial reference, automatic transformation and the key's display name. Empty
    ''' shapes add nothing.
    ''' </summary>
    Public Sub InsertImage(ByRef aSR As ISpatialReference,
                           ByRef aGLayer As IGraphicsLayer,
                           ByVal aSize As Double,
                           Optional ByVal aAnchorPnt As esriAnchorPointEnum = esriAnchorPointEnum.esriTopLeftCorner,
                           Optional ByVal aXOffset As Double = 0, Optional ByVal aYOffest As Double = 0)

      If _Shape.IsEmpty Then : Exit Sub : End If

      Dim lIGCntnr As IGraphicsContainer

      Dim lEMFPicElement As IPictureElement4
      Dim lElement As IElement

      Dim lElmntPrps As IElementProperties3

      Dim lEnvelope As IEnvelope
      Dim lIGeometry As IGeometry

      Dim lXOff As Double
      Dim lYOff As Double

      Dim lWidth As Double
      Dim lHeight As Double

      lIGCntnr = CType(aGLayer, IGraphicsContainer)

      lEMFPicElement = New ESRI.ArcGIS.Carto.EmfPictureElement
      lEnvelope = New ESRI.ArcGIS.Geometry.Envelope

      lEMFPicElement.SavePictureInDocument = True
      lEMFPicElement.MaintainAspectRatio = True

      If TypeOf Tag Is String Then : lEMFPicElement.ImportPictureFromFile(CStr(Tag)) : End If
      ' The first output goes into lHeight and the second into lWidth, the reverse of
      ' GraphicAddToLayer. Outputs 200 and 100 with size 100 give lSY = 100 and lSX = 50, the same
      ' extents GraphicAddToLayer produces.
      lEMFPicElement.QueryIntrinsicSize(lHeight, lWidth)

      Dim lSX As Double
      Dim lSY As Double

      If lHeight < lWidth Then
        lSY = aSize * lHeight / lWidth
        lSX = aSize
      Else
        lSY = aSize
        lSX = aSize * lWidth / lHeight
      End If

      lXOff = ((_Shape.Envelope.XMin + _Shape.Envelope.XMax) / 2) + aXOffset
      lYOff = ((_Shape.Envelope.YMin + _Shape.Envelope.YMax) / 2) + aYOffest

      Select Case aAnchorPnt
        Case esriAnchorPointEnum.esriTopLeftCorner
          lEnvelope.PutCoords(lXOff, lYOff - lSX, lXOff + lSY, lYOff)
        Case esriAnchorPointEnum.esriTopMidPoint
          lEnvelope.PutCoords(lXOff - lSY / 2, lYOff - lSX, lXOff + lSY / 2, lYOff)
        Case esriAnchorPointEnum.esriTopRightCorner
          lEnvelope.PutCoords(lXOff - lSY, lYOff - lSX, lXOff, lYOff)

        Case esriAnchorPointEnum.esriLeftMidPoint
          lEnvelope.PutCoords(lXOff, lYOff - lSX / 2, lXOff + lSY, lYOff + lSX / 2)
        Case esriAnchorPointEnum.esriCenterPoint
          lEnvelope.PutCoords(lXOff - lSY / 2, lYOff - lSX / 2, lXOff + lSY / 2, lYOff + lSX / 2)
        Case esriAnchorPointEnum.esriRightMidPoint
          lEnvelope.PutCoords(lXOff - lSY, lYOff - lSX / 2, lXOff, lYOff + lSX / 2)

        Case esriAnchorPointEnum.esriBottomLeftCorner
          lEnvelope.PutCoords(lXOff, lYOff, lXOff + lSY, lYOff + lSX)
        Case esriAnchorPointEnum.esriBottomMidPoint
          lEnvelope.PutCoords(lXOff - lSY / 2, lYOff, lXOff + lSY / 2, lYOff + lSX)
        Case esriAnchorPointEnum.esriBottomRightCorner
          lEnvelope.PutCoords(lXOff - lSY, lYOff, lXOff, lYOff + lSX)

        Case Else
          lEnvelope.PutCoords(lXOff, lYOff - lSX, lXOff + lSY, lYOff)
      End Select

      lIGeometry = lEnvelope
      lElement = lEMFPicElement
      lElement.Geometry = lIGeometry

      lElmntPrps = lElement
      ' The element carries the reference its coordinates are in, and AutoTransform lets ArcMap
      ' transform it when the map's reference differs.
      lElmntPrps.SpatialReference = aSR
      lElmntPrps.AutoTransform = True
      lElmntPrps.Name = DName

      lIGCntnr.AddElement(lElement, 0)

      ' Finaly Release Object
      Call ArcObjectsLib.Release(lEMFPicElement)

    End Sub
  End Class

#Region " Class Method "

  ''' <summary>
  ''' Registers this instance as the shared one, reads the timeout, and probes the initial server
  ''' state. No COM object is created here.
  ''' </summary>
  Sub New()

    Dim lApp As IApplication

    lApp = GeODinExtension.GetApplication()

    sGeODinObject = Me

    mExtension = GeODinExtension.GetGeODinExtension

    mMxDocument = TryCast(lApp.Document, IMxDocument)

    ' Registry.GetValue returns the default when the value is missing and Nothing when the key is
    ' missing; the If covers the second case. A non-numeric value makes CInt throw.
    _ComTimeOut = CInt(If(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\GeODin-System\Extension\ArcGeODin",
                                                    "TimeOut", mcComTimeOut), mcComTimeOut))
    _Method = enumMethod.Keine

    Call ComObjectReset()

  End Sub

#End Region ' Class Method ///////////////////////////////////////////////////

#Region " Properties "

  Public Property ComTimeOut() As Int32
    Get
      Return _ComTimeOut
    End Get
    Set(ByVal value As Int32)
      _ComTimeOut = value
    End Set
  End Property

  ''' <summary>
  ''' While not yet connected, each read re-probes. A server started after the extension loaded
  ''' moves the state from Available to Running on the next read.
  ''' </summary>
  Public ReadOnly Property ComState() As enumComState
    Get

      If _ComState < enumComState.Connected Then
        If TypeFromProgID(mcObjectName) Is Nothing Then
          _ComState = enumComState.NotAvailable
        ElseIf RegHandle > 0 Then
          _ComState = enumComState.Running
        Else
          _ComState = enumComState.Available
        End If
      End If

      ComState = _ComState

    End Get
  End Property

  ''' <summary>
  ''' Returns -1, with a logged warning, when the key or the Handle value is missing. Callers treat
  ''' any value above 0 as a running server.
  ''' </summary>
  Public ReadOnly Property RegHandle() As Int64
    Get

      Dim lRegSubKey As RegistryKey

      Const lConRKey = "Handle"

      lRegSubKey = Registry.CurrentUser.OpenSubKey(mcObjectHKey)

      If lRegSubKey Is Nothing Then
        gGeODin.Log.Warning(String.Format("Missing HKEY_CURRENT_USER\{0}!", mcObjectHKey))
        RegHandle = -1
      ElseIf lRegSubKey.GetValue(lConRKey) Is Nothing Then
        gGeODin.Log.Warning(String.Format("Missing HKEY_CURRENT_USER\{0}({1})!", mcObjectHKey, lConRKey))
        RegHandle = -1
        lRegSubKey.Close()
      Else
        RegHandle = CType(lRegSubKey.GetValue(lConRKey), Int64)
        lRegSubKey.Close()
      End If

    End Get
  End Property

  Public ReadOnly Property RegBuild() As String
    Get

      Dim lRegSubKey As RegistryKey

      Const lConRKey = "Build"

      If 0 And _ComState < enumComState.Running Then
        RegBuild = ""
        Exit Property
      End If

      lRegSubKey = Registry.CurrentUser.OpenSubKey(mcObjectHKey)

      If lRegSubKey Is Nothing Then
        gGeODin.Log.Warning(String.Format("Missing HKEY_CURRENT_USER\{0}!", mcObjectHKey))
        RegBuild = ""
      ElseIf lRegSubKey.GetValue(lConRKey) Is Nothing Then
        gGeODin.Log.Warning(String.Format("Missing HKEY_CURRENT_USER\{0}({1})!", mcObjectHKey, lConRKey))
        RegBuild = ""
        lRegSubKey.Close()
      Else
        RegBuild = CType(lRegSubKey.GetValue(lConRKey), String)
        lRegSubKey.Close()
      End If

    End Get
  End Property

  Public ReadOnly Property RegRootDir() As String
    Get

      Dim lRegSubKey As RegistryKey

      Const lConRKey = "RootDir"

      ' Returns an empty string until the state is at least Running.
      If _ComState < enumComState.Running Then
        RegRootDir = ""
        Exit Property
      End If

      lRegSubKey = Registry.CurrentUser.OpenSubKey(mcObjectHKey)

      If lRegSubKey Is Nothing Then
        gGeODin.Log.Warning(String.Format("Missing HKEY_CURRENT_USER\{0}!", mcObjectHKey))
        RegRootDir = ""
      ElseIf lRegSubKey.GetValue(lConRKey) Is Nothing Then
        gGeODin.Log.Warning(String.Format("Missing HKEY_CURRENT_USER\{0}({1})!", mcObjectHKey, lConRKey))
        RegRootDir = ""
        lRegSubKey.Close()
      Else
        RegRootDir = CType(lRegSubKey.GetValue(lConRKey), String)
        lRegSubKey.Close()
      End If

    End Get
  End Property

  Public ReadOnly Property ComLicInf() As LicenceInfo
    Get
      Return _ComLicInf
    End Get
  End Property

  Public Property Method() As enumMethod
    Get
      Return _Method
    End Get
    Set(ByVal value As enumMethod)
      _Method = value
    End Set
  End Property

  ''' <summary>
  ''' Every read builds new tool objects, so a value set on a tool, such as Layout, does not survive
  ''' the next read of this property.
  ''' </summary>
  Public ReadOnly Property Tools() As List(Of IComTool)
    Get
      Dim lTools As New List(Of IComTool)

      'Name,Type,MethID,MethSubID
      lTools.Add(New ComToolBase(&H11, enumComToolType.ToolHotlink, 0, 0))
      lTools.Add(New ComToolBase(&H12, enumComToolType.ToolHotlink, enumMethod.Datenerfassung, 0))
      lTools.Add(New ComToolBase(&H13, enumComToolType.ToolHotlink, enumMethod.MesswerteBearbeiten, 0))
      lTools.Add(New ComToolBase(&H14, enumComToolType.ToolHotlink, enumMethod.GrafikBearbeiten, 0))
      ' Same method as &H14, but GloRequired makes GloExclamation report whether the layout file
      ' is set and exists.
      lTools.Add(New ComToolBase(&H15, enumComToolType.ToolHotlink Or enumComToolType.GloRequired, enumMethod.GrafikBearbeiten, 0))

      lTools.Add(New ComToolGetImage(&H25, -1))

      lTools.Add(New ComToolBase(&H23, enumComToolType.ToolSelection, 0, 0))

      lTools.Add(New ComToolBase(&H24, enumComToolType.ToolSelection, enumMethod.ProfilschnittStarten, 0))

      Return lTools
    End Get
  End Property

  ''' <summary>
  ''' Fixed-argument form of funcGetSelectableGeODinLayers. It returns Nothing instead of an empty
  ''' list when no selectable flagged layer exists.
  ''' </summary>
  Friend ReadOnly Property SelectableGeODinLayers() As List(Of IFeatureLayer)
    Get
      Dim i As Integer
      Dim ll As Integer

      Dim fl As IFeatureLayer

      Dim s As List(Of IFeatureLayer)

      Dim mpLy As IEnumLayer
      Dim lUID As UID
      Dim lLyrx As Boolean
      Dim lLyrE As ILayerExtensions

      Dim lPSet2 As IPropertySet2

      s = New List(Of IFeatureLayer)

      With mMxDocument.FocusMap

        lUID = New UID

        lUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}" ' IGeoFeatureLayer

        mpLy = .Layers(lUID, True)
        fl = TryCast(mpLy.Next, IFeatureLayer)
        Do Until fl Is Nothing
          lLyrx = False

          lLyrE = fl

          For ll = 0 To lLyrE.ExtensionCount - 1
            Try
              ' Extensions that are not property sets, or that lack the property, throw here; the
              ' empty catch skips them.
              lPSet2 = CType(lLyrE.Extension(ll), IPropertySet2)
              If UCase(lPSet2.GetProperty(mGeODinLyrProp)) = mGeODinLyrGUID.ToUpper Then
                lLyrx = True
              End If
            Catch ex As Exception

            End Try
          Next

          If fl.Selectable And lLyrx Then
            s.Add(fl)
          End If

          fl = TryCast(mpLy.Next, IFeatureLayer)
        Loop

      End With

      If s.Count > 0 Then : Return s
      Else : Return Nothing
      End If

    End Get
  End Property

#End Region ' Properties ////////////////////////////////////////////////////

#Region " Shared Methodes "

  Friend Shared Function GetGeODinObject() As GeODinObject

    GetGeODinObject = sGeODinObject

  End Function

  ''' <summary>
  ''' Status text for display. The checks run in order: no instance, not installed, no licence
  ''' parsed yet (registry build shown), then the parsed version.
  ''' </summary>
  Public Shared Function GetLicenceInfo() As String

    Dim lGeOdin = GeODinObject.sGeODinObject

    If lGeOdin Is Nothing Then
      GetLicenceInfo = "GeODin (LicenceInfo not found)"
    ElseIf lGeOdin.ComState = enumComState.NotAvailable Then
      GetLicenceInfo = "GeODin (Software not installed)"
    ElseIf lGeOdin.ComLicInf Is Nothing Then
      GetLicenceInfo = String.Format("GeODin (Build {0})", lGeOdin.RegBuild)
    Else
      GetLicenceInfo = String.Format("GeODin ({0})", lGeOdin.ComLicInf.Version)
    End If

  End Function

#End Region ' Shared Methodes //////////////////////////////////////////////

#Region " Private Methodes "

  ''' <summary>
  ''' Cache of ProgID lookups, including Nothing results, so a failed lookup does not scan the
  ''' assemblies again.
  ''' </summary>
  Private Shared sProgIDTypes As New Dictionary(Of String, Type)

  ''' <summary>
  ''' The class registered under a ProgID: a public class of this assembly or of one it
  ''' references whose ProgId attribute or full name is the ProgID. Nothing when there is none.
  ''' </summary>
  Friend Shared Function TypeFromProgID(ByVal aProgID As String) As Type
    If Not sProgIDTypes.ContainsKey(aProgID) Then
      Dim lThis As Reflection.Assembly = GetType(GeODinObject).Assembly
      ' Only this assembly and the assemblies it references directly are scanned, and each is
      ' loaded on the first lookup of a ProgID.
      Dim lAssemblies = {lThis}.Concat(lThis.GetReferencedAssemblies().Select(Function(n) Reflection.Assembly.Load(n)))
      sProgIDTypes(aProgID) = lAssemblies.SelectMany(Function(a) a.GetExportedTypes()).FirstOrDefault( _
        Function(t) t.FullName = aProgID OrElse t.GetCustomAttributes(GetType(Runtime.InteropServices.ProgIdAttribute), False).Cast(Of Runtime.InteropServices.ProgIdAttribute)().Any(Function(p) p.Value = aProgID))
    End If
    Return sProgIDTypes(aProgID)
  End Function

  ''' <summary>
  ''' Releases the runtime callable wrapper until ReleaseComObject reports a count of 0, drops the
  ''' licence, then probes the state again as ComState does. The release loop exits at once if the
  ''' object is not a COM object.
  ''' </summary>
  Friend Sub ComObjectReset()

    If Not _ComObject Is Nothing Then
      Dim i As Integer = 0
      Do
        If System.Runtime.InteropServices.Marshal.IsComObject(_ComObject) Then i = System.Runtime.InteropServices.Marshal.ReleaseComObject(_ComObject)
      Loop While i > 0

      _ComObject = Nothing
      _ComLicInf = Nothing

    End If

    If TypeFromProgID(mcObjectName) Is Nothing Then
      _ComState = enumComState.NotAvailable
    ElseIf RegHandle > 0 Then
      _ComState = enumComState.Running
    Else
      _ComState = enumComState.Available
    End If

  End Sub

  ''' <summary>
  ''' Turns INI-style text into one dictionary per "[section]", with the name under the key
  ''' "Section". Key lines before any header go into a section named "¿Unknown?". "[A]", "x=1",
  ''' "y=2" gives a single dictionary {Section: A, x: 1, y: 2}. A repeated key within a section
  ''' makes Add throw.
  ''' </summary>
  Private Function ConvertComResToList(ByVal aComRes As String) As List(Of Dictionary(Of String, String))

    Dim lList As New List(Of Dictionary(Of String, String))

    Dim lDict As Dictionary(Of String, String)

    Dim lSecExp As New Regex("(\s*)\[(?<sec>\S+)\](\s*)")
    Dim lKeyExp As New Regex("(\s*)(?<key>\w+)(\s*)=(\s*)(?<val>.+)(\s*)")

    Dim lMatch As Match

    For Each line As String In Split(aComRes, vbCrLf)

      lMatch = lSecExp.Match(line)
      If lMatch.Success Then
        lDict = New Dictionary(Of String, String)
        lList.Add(lDict)
        lDict.Add("Section", lMatch.Groups("sec").Value)
      Else
        lMatch = lKeyExp.Match(line)
        If lMatch.Success Then
          If lDict Is Nothing Then
            lDict = New Dictionary(Of String, String)
            lList.Add(lDict)
            lDict.Add("Section", "¿Unknown?")
          End If
          lDict.Add(lMatch.Groups("key").Value, lMatch.Groups("val").Value)
        ElseIf line = "" Then
        Else
        End If
      End If

    Next

    For Each lDict In lList
      For Each kv In lDict
      Next
    Next

    ConvertComResToList = lList

  End Function

  ''' <summary>
  ''' Succeeds only when the raw licence text contains "- ArcGIS Extension". A missing module is
  ''' logged and shown; a server error fails silently. Both failures reset the COM object.
  ''' </summary>
  Private Function ComObjectLicence() As Boolean

    Dim lExcNmbr As Integer
    Dim lLicInf As String

    Const cReqLicense As String = "- ArcGIS Extension"

    If _ComObject Is Nothing Then : Return False : End If

    lLicInf = _ComObject.LicenceInfo
    lExcNmbr = _ComObject.ExceptionValue

    If lExcNmbr = 0 Then
      ComObjectLicence = lLicInf.Contains(cReqLicense)
      If Not ComObjectLicence Then
        lLicInf = "GeODin-Modul " & cReqLicense & " is not licenced!" & vbCrLf & vbCrLf & lLicInf
        gGeODin.Log.Exlamation(lLicInf)
        MsgBox(lLicInf, MsgBoxStyle.Exclamation, "GeODin")
      End If
    Else
      ComObjectLicence = False
    End If

    If Not ComObjectLicence Then
      ComObjectReset()
    End If

  End Function

  ''' <summary>
  ''' Attaches to the running server if the registry holds a handle and creates one otherwise. It
  ''' then polls the licence text, waits for module lines, offers a retry dialog, and finally runs
  ''' the licence check that sets Connected. Failures are logged, shown and raised again.
  ''' </summary>
  Friend Sub ComObjectGet()

    Dim lMouseCursor As IMouseCursor
    Dim lExcNmbr As Integer

    Dim lLicInf As String

    Dim actGeODin2Top As IntPtr

    Try
      lMouseCursor = New MouseCursorClass
      lMouseCursor.SetCursor(2)

      actGeODin2Top = GetForegroundWindow()

      If RegHandle > 0 Then
        _ComObject = CType(GetObject("", mcObjectName), geodin.GeODinApplication)
      Else
        _ComObject = CType(CreateObject(mcObjectName), geodin.GeODinApplication)
      End If

      ' Wait for GrafikGoodies ?! -
      Dim lDataTime As DateTime = DateTime.Now
      ' Loops while the server reports an error, waiting between tries. It stops with a parsed
      ' licence once the error is 0, or with an exception when the text is empty or the timeout
      ' has passed.
      Do
        lLicInf = _ComObject.LicenceInfo
        lExcNmbr = _ComObject.ExceptionValue

        If lExcNmbr = 0 And lLicInf <> "" Then
          _ComLicInf = New LicenceInfo(lLicInf)

        ElseIf lExcNmbr = 0 And lLicInf = "" Then
          Throw New ApplicationException(String.Format(mExtension.GetResTerm("GeODinObject_e002"), vbCrLf))

        ElseIf DateTime.Now.Subtract(lDataTime).TotalSeconds > _ComTimeOut Then
          Throw New ApplicationException(mExtension.GetResTerm("GeODinObject_e003"))

        Else

          gGeODin.Log.Information(String.Format("GeODin pooling {0:F0}ms (Exception {1:D2} - {2})",
                                              DateTime.Now.Subtract(lDataTime).TotalSeconds,
                                              lExcNmbr,
                                              Replace(_ComObject.ExceptionMsg, vbCrLf, "")))

          ' The wait grows with the timeout: 1 second below 100, otherwise timeout \ 100 seconds.
          Delay(IIf(_ComTimeOut < mcComTimeOut, 1, _ComTimeOut \ mcComTimeOut))
        End If

      Loop While lExcNmbr <> 0

      lDataTime = DateTime.Now
      ' A licence without module lines means the server is not ready yet. It is brought to the
      ' front and asked again until modules appear or the timeout passes.
      Do While _ComLicInf.Level.Count = 0 AndAlso DateTime.Now.Subtract(lDataTime).TotalSeconds < _ComTimeOut

        ComObjectToTop()

        Call Delay(IIf(_ComTimeOut < mcComTimeOut, 1, _ComTimeOut \ mcComTimeOut))

        lLicInf = _ComObject.LicenceInfo
        lExcNmbr = _ComObject.ExceptionValue

        If lExcNmbr = 0 Then
          _ComLicInf = New LicenceInfo(lLicInf)
        Else
          Throw New ApplicationException(mExtension.GetResTerm("GeODinObject_e001"))
        End If

      Loop

      ' Gives the focus back to the window that had it before the server was started or attached.
      SetForegroundWindow(actGeODin2Top)

      ' If modules are still missing, the user can retry any number of times. Cancel leaves the
      ' loop with an empty level list, and ComObjectLicence then rejects it.
      Do While _ComLicInf.Level.Count = 0 AndAlso MsgBoxResult.Retry = MsgBox("GeODin - Module could not be found!" & vbCrLf & vbCrLf & lLicInf,
                                                                              MsgBoxStyle.Exclamation Or MsgBoxStyle.RetryCancel, "GeODin")
        lMouseCursor.SetCursor(2)
        lLicInf = _ComObject.LicenceInfo
        lExcNmbr = _ComObject.ExceptionValue

        If lExcNmbr = 0 Then
          _ComLicInf = New LicenceInfo(lLicInf)
        Else
          Throw New ApplicationException(mExtension.GetResTerm("GeODinObject_e001"))

        End If

      Loop

      If ComObjectLicence() Then

        _ComState = enumComState.Connected

        ' Once connected, the object manager is hidden. The select methods show it again when they
        ' run.
        _ComObject.ObjectManagerVisible = False

      End If

      SetForegroundWindow(actGeODin2Top)

    Catch ex As Exception
      gGeODin.Log.Critical(ex.Message)
      MsgBox(ex.Message, MsgBoxStyle.Critical, "GeODin")
      Throw ex
    Finally
      lMouseCursor = Nothing
    End Try

  End Sub

  ''' <summary>
  ''' Decides how to reach the server. If it is not installed, a message is shown. If it is running,
  ''' it is used directly when its root directory matches the configured one, and otherwise only
  ''' after the user confirms. If it is not running, the configured root folder is written to the
  ''' registry before it is started. Every failure, including a cancel, is swallowed after
  ''' ComObjectReset.
  ''' </summary>
  Friend Sub ComObjectInitialize()

    Dim lRootDir As String
    Dim lDlgResult As DialogResult
    Dim lMsgString As String

    Dim lRegSubKey As RegistryKey
    Dim lRegSubKeyItems() As String

    Try

      If TypeFromProgID(mcObjectName) Is Nothing Then

        lMsgString = String.Format(gGeODin.GetResTerm("ComObj_NotAvailable"), vbCrLf, RegBuild)

        gGeODin.Log.Exlamation(lMsgString)

        MsgBox(lMsgString, 0 + MsgBoxStyle.Exclamation, gGeODin.GetResTitle("ComOpen_dlgTitel"))

        Throw New ApplicationException(enumComState.NotAvailable.ToString)

      ElseIf RegHandle > 0 Then

        ' RegRootDir and gGeODin.RootDir are both lower-cased, so the match ignores case. An
        ' empty RootDir accepts any running instance.
        If RegRootDir.ToLower = LCase(gGeODin.RootDir) Or gGeODin.RootDir = "" Then

          lDlgResult = DialogResult.OK

        Else

          lRootDir = Path.Combine(RegRootDir, mcGeODinINI)

          lMsgString = String.Format(gGeODin.GetResTerm("ComOpen_msgRunning"), vbCrLf, RegBuild)
          gGeODin.Log.Warning(lMsgString, lRootDir)

          lMsgString &= String.Format(gGeODin.GetResTerm("ComOpen_qryUseing"), vbCrLf, lRootDir)
          lDlgResult = MessageBox.Show(lMsgString,
                                       gGeODin.GetResTitle("ComOpen_dlgTitel"),
                                       MessageBoxButtons.OKCancel,
                                       MessageBoxIcon.Question,
                                       MessageBoxDefaultButton.Button1,
                                       0)

        End If

        If lDlgResult = System.Windows.Forms.DialogResult.OK Then : Call ComObjectGet()
        Else
          gGeODin.Log.Warning(gGeODin.GetResTerm("ComOpen_qyrCanceled"))
          Throw New ApplicationException("CanceledByUser")
        End If

      Else

        ' The ComServer key is opened writable, or created when missing, and its ApplicationFolder
        ' value is set before ComObjectGet creates the server.
        If gGeODin.RootDir <> "" Then

          lRegSubKeyItems = {}

          lRegSubKey = Registry.CurrentUser.OpenSubKey("Software\GeODin-System\ComServer", True)

          If lRegSubKey Is Nothing Then
            gGeODin.Log.Warning("LoadSettings:: RegistryKey Software\GeODin-System\Extension\ArcGeODin nicht gefunden!")
            lRegSubKey = Registry.CurrentUser.CreateSubKey("Software\GeODin-System\ComServer")
          End If

          lRegSubKey.SetValue("ApplicationFolder", gGeODin.RootDir)

          lRegSubKey.Close()

          lDlgResult = DialogResult.OK

        Else
          lDlgResult = DialogResult.OK
        End If

        If lDlgResult = DialogResult.OK Then

          Call ComObjectGet()

        Else
          gGeODin.Log.Warning(gGeODin.GetResTerm("ComOpen_qyrCanceled"))
          Throw New ApplicationException("CanceledByUser")
        End If

      End If

    Catch ex As Exception

      Call ComObjectReset()

    End Try

  End Sub

  ''' <summary>
  ''' Sends a configuration request only when connected and parses the text reply with
  ''' ConvertComResToList. A DBNull reply leaves the Try early. Any error is swallowed, and the
  ''' function returns Nothing in every path.
  ''' </summary>
  Friend Function ComObjectConifg()

    Dim lScript As String
    lScript = String.Format("[Params]{0}Execute = GeODinXTN4AGConfig", vbCrLf)

    Try

      If _ComState = enumComState.Connected Then

        Dim lData As String

        Dim lType = _ComObject.DATARequest(lScript)

        If Not DBNull.Value.Equals(lType) Then : lData = CStr(lType)

        Else
          Exit Try
        End If

        Call ConvertComResToList(lData)

      End If

    Catch ex As Exception

    End Try

    ComObjectConifg = Nothing

  End Function

  ''' <summary>
  ''' Returns the window that was in front before, so callers can restore it with
  ''' SetForegroundWindow. It raises the first process named "geodin"; if there is none, indexing
  ''' throws, the error is swallowed, and the earlier handle is still returned.
  ''' </summary>
  Friend Function ComObjectToTop() As IntPtr

    Dim actGeODin2Top As IntPtr = IntPtr.Zero
    Try

      actGeODin2Top = GetForegroundWindow()

      Dim myProcess As Process = Process.GetProcessesByName("geodin")(0)

      SetForegroundWindow(myProcess.MainWindowHandle)

    Catch ex As Exception
    End Try

    ComObjectToTop = actGeODin2Top

  End Function

#End Region ' Private Methodes //////////////////////////////////////////////

#Region " Public Methodes "

  ''' <summary>
  ''' Selects a location through the server's SelectLocation call. Errors are only logged, and the
  ''' result is the Integer default 0 in every path.
  ''' </summary>
  Friend Function SelectLocation(ByRef aDatabase As GeODinDatabase,
                                 ByVal aPrjID As String, ByVal aLocID As Integer) As Integer

    Try
      If Me._ComState <> enumComState.Connected Then
        Throw New ApplicationException("GeODin ist nicht verbunden!")
      Else

        _ComObject.ObjectManagerVisible = True
        mComExcVal = _ComObject.SelectLocation(aDatabase.AppName, aDatabase.AppUsr, aDatabase.AppPwd, aPrjID, aLocID)

        If mComExcVal <> 0 Then
          mComExcMsg = _ComObject.ExceptionMsg
          Throw New ApplicationException(mComExcMsg)
        End If

      End If

    Catch ex As Exception
      gGeODin.Log.Critical("GeODin-Error: " & ex.Message)
    End Try

  End Function

  ''' <summary>
  ''' Like the overload above, but the database is taken from the feature layer.
  ''' </summary>
  Friend Function SelectLocation(ByRef aFLayer As IFeatureLayer,
                                 ByVal aPRJID As String, ByVal aLOCID As Int32) As Integer

    Dim lDatabase As GeODinDatabase

    Try

      lDatabase = GeODinQuery.GetDbFromFLayer(aFLayer)

      If Me._ComState <> enumComState.Connected Then
        Throw New ApplicationException("GeODin ist nicht verbunden!")
      Else

        _ComObject.ObjectManagerVisible = True
        mComExcVal = _ComObject.SelectLocation(lDatabase.AppName, lDatabase.AppUsr, lDatabase.AppPwd, aPRJID, aLOCID)

        If mComExcVal <> 0 Then
          mComExcMsg = _ComObject.ExceptionMsg
          Throw New ApplicationException(mComExcMsg)
        End If

      End If

    Catch ex As Exception
      gGeODin.Log.Critical("GeODin-Error: " & ex.Message)
    End Try

    SelectLocation = 0

  End Function

  ''' <summary>
  ''' Builds a [Params] script with credentials and Expand=false, then adds object type 1 for
  ''' location queries and other types, or 2 for measurement queries. Project "P1" with location 7
  ''' gives ObjectID=P10007, a measurement query uses the inventory ID, and the Query line is left
  ''' out when Desc is "%". Failures are shown, logged and raised again.
  ''' </summary>
  Friend Function SelectObject(ByRef aQry As GeODinQuery, ByVal aPRJID As String, ByVal aLOCID As Int32, ByVal aINVID As String) As Integer

    Dim lScript As String

    Dim lProjID As String
    Dim lLoctID As String
    Dim lInvsID As String
    Dim lParent As String

    Try

      If Me._ComState <> enumComState.Connected Then

        Throw New ApplicationException("GeODin ist nicht verbunden!")

      Else

        _ComObject.ObjectManagerVisible = True

        lScript = "[Params]"

        lScript = String.Format("{1}{0}Database={2}{0}UserName={3}{0}Password={4}",
                                vbCrLf, lScript, aQry.Database.AppName, aQry.Database.AppUsr, aQry.Database.AppPwd)
        lScript = String.Format("{1}{0}Expand={2}", vbCrLf, lScript, "false")
        Select Case aQry.QryDesc

          Case GeODinQuery.EnumDesc.LocGType
            lScript = String.Format("{1}{0}ObjectType={2}{0}ParentNode={3}", vbCrLf, lScript, 1, "ProjectQueries")
            lScript = IIf(aQry.Desc = "%", lScript, String.Format("{1}{0}Query={2}", vbCrLf, lScript, aQry.Name))
            lScript = String.Format("{1}{0}ObjectID={2}", vbCrLf, lScript, aPRJID & aLOCID.ToString("0000"))

          Case GeODinQuery.EnumDesc.MesGType

            lScript = String.Format("{1}{0}ObjectType={2}{0}ParentNode={3}", vbCrLf, lScript, 2, "ProjectQueries")
            lScript = String.Format("{1}{0}ObjectID={2}", vbCrLf, lScript, aINVID)

          Case Else

            lScript = String.Format("{1}{0}ObjectType={2}{0}ParentNode={3}", vbCrLf, lScript, 1, "ProjectQueries")
            lScript = String.Format("{1}{0}ObjectID={2}", vbCrLf, lScript, aPRJID & aLOCID.ToString("0000"))

        End Select

        mComExcVal = _ComObject.SelectObject(lScript)

        SelectObject = mComExcVal
        If mComExcVal <> 0 Then
          mComExcMsg = _ComObject.ExceptionMsg
          Throw New ApplicationException(mComExcMsg)
        End If

      End If

    Catch ex As Exception
      MsgBox("GeODin-Error: " & ex.Message, MsgBoxStyle.Critical, gGeODin.GetResTitle(, "COM-Server"))
      gGeODin.Log.Critical("GeODin-Error: " & ex.Message)
      SelectObject = 999
      Throw ex
    End Try

  End Function

  ''' <summary>
  ''' Joins the inventory IDs with CRLF. The loop adds a leading break, which the two TrimStart
  ''' calls remove (first CR, then LF), leaving "ID1\r\nID2". Location queries use category 0 and
  ''' group "LocGrp_&lt;query&gt;", other query types category 1. Failures are shown, logged and
  ''' raised again.
  ''' </summary>
  Friend Function CreateObjectSelection(ByRef aQry As GeODinQuery, ByRef aKeyList As List(Of FKey)) As Integer

    Dim lObjIDs As String = ""

    Dim lObjCat As Int32 = 1
    Dim lObjGrp As String = ""

    Dim lGLOFile As Int32 = -1 ' Kein GlobalLayout-File

    Dim lGLOPath As String = ""

    Dim lKey As FKey

    Try

      If Me._ComState <> enumComState.Connected Then

        Throw New ApplicationException("GeODin ist nicht verbunden!")

      Else

        _ComObject.ObjectManagerVisible = True

        For Each lKey In aKeyList
          lObjIDs = String.Format("{0}{1}{2}", lObjIDs, vbCrLf, lKey.InvID)
        Next

        lObjIDs = lObjIDs.TrimStart(vbCrLf).TrimStart(vbLf)
        Select Case aQry.QryDesc

          Case GeODinQuery.EnumDesc.LocGType
            lObjCat = 0
            lObjGrp = "LocGrp_" & aQry.Name

          Case GeODinQuery.EnumDesc.MesGType

            lObjCat = 1
            lObjGrp = "InvGrp_" & aQry.Name

          Case Else
            lObjCat = 1

            lObjGrp = "XtnGrp_" & aQry.Name

        End Select

        mComExcVal = _ComObject.CreateObjectSelection(aQry.Database.Name, aQry.Database.AppUsr, aQry.Database.AppPwd, lObjIDs, lObjCat, lObjGrp, lGLOFile, lGLOPath)

        CreateObjectSelection = mComExcVal
        If mComExcVal <> 0 Then
          mComExcMsg = _ComObject.ExceptionMsg
          Throw New ApplicationException(mComExcMsg)
        End If

      End If

    Catch ex As Exception
      MsgBox("GeODin-Error: " & ex.Message, MsgBoxStyle.Critical, gGeODin.GetResTitle(, "COM-Server"))
      gGeODin.Log.Critical("GeODin-Error: " & ex.Message)
      CreateObjectSelection = 999
      Throw ex
    End Try


  End Function

#End Region ' Public Methodes ///////////////////////////////////////////////

  ''' <summary>
  ''' Returns the hash of "yyyyMMdd-&lt;value&gt;" built from _ComLicDNo, so it changes every
  ''' calendar day like GetHash.
  ''' </summary>
  Friend Function GetArcGeODin() As String

    Dim lTXT As String

    lTXT = String.Format("{0}-{1}",
                         Date.Now.ToString("yyyyMMdd"), _ComLicDNo)

    GetArcGeODin = GetMd5Hash(lTXT)

  End Function

  ''' <summary>
  ''' Collects every selectable layer in the focus map with a layer extension whose given property
  ''' matches the identifier, ignoring case. Returns Nothing when there are none.
  ''' </summary>
  Friend Function funcGetSelectableGeODinLayers(ByRef pGeODinProperty As String,
                                                ByRef pGeODinIdentificator As String) As List(Of IFeatureLayer)

    Dim i As Integer
    Dim ll As Integer

    Dim fl As IFeatureLayer

    Dim s As List(Of IFeatureLayer)

    Dim mpLy As IEnumLayer
    Dim lUID As UID
    Dim lLyrx As Boolean
    Dim lLyrE As ILayerExtensions

    Dim lPSet2 As IPropertySet2

    s = New List(Of IFeatureLayer)

    With mMxDocument.FocusMap

      lUID = New UID

      lUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}" ' IGeoFeatureLayer

      mpLy = .Layers(lUID, True)
      fl = TryCast(mpLy.Next, IFeatureLayer)
      Do Until fl Is Nothing
        lLyrx = False

        lLyrE = fl

        For ll = 0 To lLyrE.ExtensionCount - 1
          Try
            lPSet2 = CType(lLyrE.Extension(ll), IPropertySet2)
            If UCase(lPSet2.GetProperty(pGeODinProperty)) = pGeODinIdentificator.ToUpper Then
              lLyrx = True
            End If
          Catch ex As Exception

          End Try
        Next

        If fl.Selectable And lLyrx Then
          s.Add(fl)
        End If

        fl = TryCast(mpLy.Next, IFeatureLayer)
      Loop

    End With

    If s.Count > 0 Then : funcGetSelectableGeODinLayers = s
    Else : funcGetSelectableGeODinLayers = Nothing
    End If

  End Function

  ''' <summary>
  ''' Walks the focus map's layers in table-of-contents order and returns the first flagged
  ''' selectable layer with at least one selected feature, matched by reference. It returns Nothing
  ''' when none has a selection.
  ''' </summary>
  Friend Function GetTopMostGeODinLayerWithSelection(ByRef pMap As IMap) As IFeatureLayer

    Dim i As Integer
    Dim ll As Integer

    Dim fl As IFeatureLayer

    Dim pSelLyrs As List(Of IFeatureLayer)
    Dim pMpLayer As IEnumLayer

    Dim pFSelect As IFeatureSelection
    Dim pFulLayr As IFeatureLayer

    Dim lUID As UID
    Dim lGDSSet As ISelectionSet

    pSelLyrs = SelectableGeODinLayers
    If pSelLyrs Is Nothing Then Exit Function

    lUID = New UID
    lUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}" ' IGeoFeatureLayer

    ' RelClass is ILayer so you have to
    ' loop through "pMpLayer"
    ' - The TopMostGeODinLayer is needed
    ' - with a Selectionset -
    pMpLayer = pMap.Layers(lUID, True)
    fl = TryCast(pMpLayer.Next, IFeatureLayer)
    Do Until fl Is Nothing

      For i = 0 To pSelLyrs.Count - 1
        pFulLayr = pSelLyrs(i)

        If fl Is pFulLayr Then
          pFSelect = CType(pFulLayr, ESRI.ArcGIS.Carto.IFeatureSelection)

          lGDSSet = pFSelect.SelectionSet
          If lGDSSet.Count > 0 Then
            GetTopMostGeODinLayerWithSelection = pFulLayr
            Exit Function
          End If

        End If

      Next i

      fl = TryCast(pMpLayer.Next, IFeatureLayer)
    Loop

  End Function

  ''' <summary>
  ''' Spins without yielding until aSeconds have passed, then returns the elapsed seconds rounded to
  ''' an Integer. With 0 it returns after a single check.
  ''' </summary>
  Private Function Delay(ByVal aSeconds As Integer) As Integer

    Dim sngStartTime As DateTime

    sngStartTime = DateTime.Now
    Do
    Loop While DateTime.Now.Subtract(sngStartTime).TotalSeconds < aSeconds
    Return DateTime.Now.Subtract(sngStartTime).TotalSeconds

  End Function

  ''' <summary>
  ''' Win32 calls from User32: read the foreground window, bring a window to the front, and free the
  ''' icon handle created for the dialog.
  ''' </summary>
  Private Declare Function GetForegroundWindow Lib "User32" () As IntPtr
  Private Declare Function SetForegroundWindow Lib "User32" (ByVal hWnd As IntPtr) As Boolean
  Private Declare Function DestroyIcon Lib "User32" (ByVal hIcon As IntPtr) As Boolean

End Class
