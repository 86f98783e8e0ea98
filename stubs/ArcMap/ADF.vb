' Stand-in for the ArcMap host's object model (ESRI.ArcGIS): the ADF base classes, component
' categories and picture helper, and the Geoprocessing part that the plug-in 001 calls. The base
' classes keep the values a command sets in its fields and hand them to the host. Plain classes
' instead of COM coclasses; no vendor code.
Namespace ESRI.ArcGIS.ADF.BaseClasses
    Public MustInherit Class BaseCommand
        Protected m_bitmap As Bitmap
        Protected m_caption As String
        Protected m_category As String
        Protected m_message As String
        Protected m_name As String
        Protected m_toolTip As String
        Protected m_enabled As Boolean = True
        Protected m_checked As Boolean

        Public MustOverride Sub OnCreate(ByVal hook As Object)

        Public Overridable Sub OnClick()
        End Sub

        Public Overridable ReadOnly Property Caption As String
            Get
                Return m_caption
            End Get
        End Property

        Public Overridable ReadOnly Property Tooltip As String
            Get
                Return m_toolTip
            End Get
        End Property

        Public Overridable ReadOnly Property Bitmap As Bitmap
            Get
                Return m_bitmap
            End Get
        End Property

        Public Overridable ReadOnly Property Enabled As Boolean
            Get
                Return m_enabled
            End Get
        End Property

        Public Overridable ReadOnly Property Checked As Boolean
            Get
                Return m_checked
            End Get
        End Property

        Public Overridable ReadOnly Property HelpFile As String
            Get
                Return Nothing
            End Get
        End Property

        Public Overridable ReadOnly Property HelpContextID As Integer
            Get
                Return 0
            End Get
        End Property
    End Class

    ''' <summary>A command that also takes the map's mouse events while it is the current tool.</summary>
    Public MustInherit Class BaseTool
        Inherits BaseCommand

        Protected m_cursor As Cursor

        Public Overridable ReadOnly Property Cursor As Cursor
            Get
                Return m_cursor
            End Get
        End Property

        Public Overridable Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        End Sub

        Public Overridable Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        End Sub

        Public Overridable Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        End Sub
    End Class

    ''' <summary>A menu: the ProgIDs of its commands in order, each with whether a group begins there.</summary>
    Public MustInherit Class BaseMenu
        Public ReadOnly Items As New List(Of KeyValuePair(Of String, Boolean))
        Private mBeginGroup As Boolean

        Protected Sub AddItem(ByVal progID As String)
            Items.Add(New KeyValuePair(Of String, Boolean)(progID, mBeginGroup))
            mBeginGroup = False
        End Sub

        Protected Sub BeginGroup()
            mBeginGroup = True
        End Sub

        Public MustOverride ReadOnly Property Caption As String
        Public MustOverride ReadOnly Property Name As String
    End Class

    Public MustInherit Class BaseCommandBar
    End Class
End Namespace

Namespace ESRI.ArcGIS.ADF.CATIDs
    ''' <summary>Component categories; registering is the COM registrar's work and does nothing here.</summary>
    Public Class MxCommands
        Public Shared Sub Register(ByVal regKey As String)
        End Sub
        Public Shared Sub Unregister(ByVal regKey As String)
        End Sub
    End Class

    Public Class MxCommandBars
        Inherits MxCommands
    End Class

    Public Class MxDockableWindows
        Inherits MxCommands
    End Class

    Public Class MxExtensionJIT
        Inherits MxCommands
    End Class
End Namespace

Namespace ESRI.ArcGIS.ADF.COMSupport
    Public Class OLE
        ''' <summary>The host shows the bitmap itself.</summary>
        Public Shared Function GetIPictureDispFromBitmap(ByVal bitmap As Bitmap) As Object
            Return bitmap
        End Function
    End Class
End Namespace

Namespace ESRI.ArcGIS.Geoprocessing
    Public Interface IGeoProcessor
        Property OverwriteOutput As Boolean
        Property AddOutputsToMap As Boolean
        Sub SetEnvironmentValue(ByVal environmentName As String, ByVal Value As Object)
        Function Execute(ByVal Name As String, ByVal ValueArray As esriSystem.IVariantArray, ByVal trackCancel As Object) As Object
    End Interface

    ''' <summary>Runs no tool: the tools belong to the host.</summary>
    Public Class GeoProcessor
        Implements IGeoProcessor
        Public Property OverwriteOutput As Boolean Implements IGeoProcessor.OverwriteOutput
        Public Property AddOutputsToMap As Boolean Implements IGeoProcessor.AddOutputsToMap
        Public Sub SetEnvironmentValue(ByVal environmentName As String, ByVal Value As Object) Implements IGeoProcessor.SetEnvironmentValue
        End Sub
        Public Function Execute(ByVal Name As String, ByVal ValueArray As esriSystem.IVariantArray, ByVal trackCancel As Object) As Object Implements IGeoProcessor.Execute
            Throw New NotSupportedException("Geoprocessing tool not available: " & Name)
        End Function
    End Class
End Namespace
