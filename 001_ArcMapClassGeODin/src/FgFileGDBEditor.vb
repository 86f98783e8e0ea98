' Provides a property-grid editor tied to an ArcGIS catalog dialog that lists only file
' geodatabases. GetEditStyle tells the grid to show a modal button. Excute runs the dialog with
' single selection and a remembered start location, then takes the full path of the first item
' chosen.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI

Public Class FgFileGDBEditor
	Inherits UITypeEditor
	Private service As IWindowsFormsEditorService
	Public Sub New()

	End Sub
	Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle

		If Not context Is Nothing AndAlso Not context.Instance Is Nothing Then
			Return UITypeEditorEditStyle.Modal
		Else
			Return UITypeEditorEditStyle.Modal
		End If

	End Function

	Public Sub Excute()
		Dim pGxDialog As IGxDialog = New GxDialogClass
		Dim pFileGDBFilter As IGxObjectFilter = New GxFilterFileGeodatabasesClass
		Dim pGxObjectFilters As IGxObjectFilterCollection = CType(pGxDialog, IGxObjectFilterCollection)

		' Passing True makes the file geodatabase filter the default one in the dialog's filter
		' list.
		pGxObjectFilters.AddFilter(pFileGDBFilter, True)
		pGxDialog.RememberLocation = True
		pGxDialog.AllowMultiSelect = False
		pGxDialog.Title = "GeODin - FileGDB"
		Dim pEnumGxObject As IEnumGxObject
		' The first argument is the parent window handle; DoModalOpen returns False on cancel, and
		' nothing is read from the enumeration in that case.
		If pGxDialog.DoModalOpen(0, pEnumGxObject) Then
			Dim pGxObject As IGxObject
			pGxObject = pEnumGxObject.Next
			Dim pFileInfo As New System.IO.FileInfo(pGxObject.FullName)
			Dim sFullName As String = pFileInfo.FullName
		End If

	End Sub
End Class
