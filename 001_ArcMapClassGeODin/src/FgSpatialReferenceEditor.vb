' Supplies a property-grid editor that edits a spatial reference in the ArcGIS spatial reference
' dialog. EditValue passes the dialog a clone of the current value, so a cancel leaves the
' original untouched. A result from the dialog replaces the value and marks the owning property
' set as having its own spatial reference. The converter in this document then shows that
' reference by name instead of the default label.
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem

''' <summary>
''' GeODin Spatial Reference Editor
''' </summary>
Public Class FgSpatialReferenceEditor
	Inherits UITypeEditor
	Private mService As IWindowsFormsEditorService

	Public Sub New()
		MyBase.New()
	End Sub

	Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
		If Not context Is Nothing AndAlso Not context.Instance Is Nothing AndAlso Not provider Is Nothing Then
			mService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
			If Not mService Is Nothing Then
				' The cast throws InvalidCastException if the edited instance does not implement
				' ICPropertySet.
				Dim cps As Fg.CPropertyUI.ICPropertySet = CType(context.Instance, Fg.CPropertyUI.ICPropertySet)
				Dim pSRefDialog As ISpatialReferenceDialog2 = New SpatialReferenceDialogClass
				Dim pSpatialReference As ISpatialReference = CType(value, ISpatialReference)

				' The clone keeps changes made in the dialog away from the live object until the
				' user confirms; a Nothing result means cancel and keeps the value as passed in.
				pSpatialReference = pSRefDialog.DoModalEdit(CType(CType(pSpatialReference, IClone).Clone, ISpatialReference), True, True, True, False, False, False, False, 0)
				If Not pSpatialReference Is Nothing Then
					value = pSpatialReference
					cps.HasSpatialReference = True
				End If
			End If
		End If

		' The base UITypeEditor returns the value it is given, so this hands back either the new
		' reference or the original one.
		Return MyBase.EditValue(context, provider, value)
	End Function

	Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
		' A modal button is offered only when there is an instance to edit; otherwise the base
		' style applies.
		If Not context Is Nothing AndAlso Not context.Instance Is Nothing Then
			Return UITypeEditorEditStyle.Modal
		End If
		Return MyBase.GetEditStyle(context)
	End Function

End Class
