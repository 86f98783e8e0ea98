Imports ESRI.ArcGIS.Geometry

Namespace Fg.CPropertyUI
    ''' <summary>
    ''' The settings object that the property window shows, applies and resets.
    ''' </summary>
    Public Interface ICPropertySet
        Property SpatialReference() As ISpatialReference
        Property HasSpatialReference() As Boolean
        ReadOnly Property IsChanged() As Boolean
        ReadOnly Property ObjTag() As Object
        ReadOnly Property ObjTitle() As String
        ReadOnly Property HlpKeyword() As String
        Sub Refresh()
        Sub Apply()
        Sub OnPropertyValueChanged(ByVal s As Object, ByVal e As PropertyValueChangedEventArgs)
    End Interface
End Namespace
