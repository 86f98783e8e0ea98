Imports System.ComponentModel

Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Shows a spatial reference as text in a property grid. The label depends on whether the
''' owning property set holds an explicit reference.
''' </summary>
Public Class FgSpatialReferenceConverter
	Inherits TypeConverter

	''' <summary>
	''' Indicates whether this converter can convert an object to the specified type.
	''' </summary>
	''' <param name="context">An ITypeDescriptorContext that provides a format context. 
	''' You can use this object to get more information about the environment from which this converter is being called. 
	''' This parameter or properties of this parameter can be a null reference (Nothing in Visual Basic). 
	''' </param>
	''' <param name="destinationType">A Type that represents the type you want to convert to.</param>
	''' <returns>true if this converter can perform the conversion; otherwise, false.</returns>
	''' <remarks>You should always call the base class method System.ComponentModel.TypeConverter.CanConvertTo (System.ComponentModel.ITypeDescriptorContext, System.Type) 
	''' from your inheriting classes.</remarks>
	Public Overloads Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
		' Conversion to ISpatialReference is reported as supported, but ConvertTo only
		' produces strings and passes other target types to the base.
		If (destinationType Is GetType(ISpatialReference)) Then
			Return True
		End If
		Return MyBase.CanConvertTo(context, destinationType)
	End Function

	''' <summary>
	''' Converts the given object to another type.
	''' </summary>
	''' <param name="context">An ITypeDescriptorContext that provides a format context. 
	''' You can use this object to get more information about the environment from which this converter is being called. 
	''' This parameter or properties of this parameter can be a null reference (Nothing in Visual Basic). </param>
	''' <param name="culture">The Globalization.CultureInfo to use as the current culture.</param>
	''' <param name="value">The object to convert.</param>
	''' <param name="destinationType">The Type to convert the value parameter to.</param>
	''' <returns>The converted object.</returns>
	''' <remarks>You should always call the base class method System.ComponentModel.TypeConverter.ConvertTo (System.ComponentModel.ITypeDescriptorContext, System.Globalization.CultureInfo, System.Object, System.Type) 
	''' from your inheriting classes.</remarks>
	Public Overloads Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
		' Only spatial references become text here; any other value, Nothing included, goes to
		' the base converter.
		If (destinationType Is GetType(String)) AndAlso (TypeOf value Is ISpatialReference) Then
			Dim pSpatialReferenceIn As ISpatialReference = CType(value, ISpatialReference)

			If Not (context Is Nothing) AndAlso Not (context.Instance Is Nothing) Then

				' The grid's selected object must implement ICPropertySet, or CType throws.
				Dim cps As Fg.CPropertyUI.ICPropertySet = CType(context.Instance, Fg.CPropertyUI.ICPropertySet)
				' While HasSpatialReference is False a placeholder is shown instead of the
				' reference's name. The editor sets the flag after a successful edit.
				If cps.HasSpatialReference = True Then
					Return pSpatialReferenceIn.Name
				Else
					Return "<Default SpatialReference>"
				End If
			Else
				' Outside a grid context there is no property set to ask, so the name is shown
				' as is.
				Return pSpatialReferenceIn.Name
			End If

		End If


		Return MyBase.ConvertTo(context, culture, value, destinationType)
	End Function


End Class
