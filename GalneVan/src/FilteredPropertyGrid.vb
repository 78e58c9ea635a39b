' Shows in a PropertyGrid only those properties of the selected object whose name or description
' text contains a filter string, ignoring case. The base grid never receives the object itself.
' SelectedObject wraps it in an ObjectWrapper, whose ICustomTypeDescriptor answers property
' queries from a pre-filtered list and sends all other queries to TypeDescriptor for the real
' object. The wrapper rebuilds that list whenever its object or filter changes. Changing the
' grid's PropertyFilter reselects the object, so a fresh wrapper is built and the grid reloads.
Imports System.ComponentModel

Public Class FilteredPropertyGrid

    Inherits PropertyGrid

    ''' <summary>
    ''' Stands in for the selected object toward the base grid: it answers property queries from a
    ''' filtered list and passes every other descriptor query to TypeDescriptor for the wrapped
    ''' object.
    ''' </summary>
    Private Class ObjectWrapper

        Implements ICustomTypeDescriptor

        Private m_objSelectedObject As Object
        ''' <summary>
        ''' Descriptors of the wrapped object that pass the filter; RefreshProperties clears and
        ''' refills this list, and GetProperties reads it.
        ''' </summary>
        Private m_lstPropertyDescriptors As List(Of PropertyDescriptor)

        Public Property SelectedObject() As Object

            Get
                Return Me.m_objSelectedObject
            End Get

            Set(value As Object)
                ' Reference comparison: assigning the same instance again keeps the current list
                ' instead of rebuilding it.
                If Me.m_objSelectedObject Is value Then
                    Return
                End If

                Me.m_objSelectedObject = value

                Me.RefreshProperties()
            End Set

        End Property

        Private m_strPropertyFilter As String = String.Empty
        Public Property PropertyFilter() As String

            Get
                Return Me.m_strPropertyFilter
            End Get

            Set(value As String)
                ' Object.Equals keeps Nothing and an empty string distinct here, though
                ' RefreshProperties treats both as no filter.
                If Object.Equals(Me.m_strPropertyFilter, value) Then
                    Return
                End If

                Me.m_strPropertyFilter = value

                Me.RefreshProperties()
            End Set

        End Property

        Public Sub New(objSelectedObject As Object)

            Me.m_lstPropertyDescriptors = New List(Of PropertyDescriptor)

            Me.m_objSelectedObject = objSelectedObject

            Me.RefreshProperties()

        End Sub

#Region "ICustomTypeDescriptor.GetProperties"

        ''' <summary>
        ''' The attribute array the grid passes is not applied; the same pre-filtered list is
        ''' returned.
        ''' </summary>
        Public Function GetProperties(attributes() As System.Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
            Return Me.GetProperties()
        End Function

        Public Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
            ' Built as a read-only collection over a fresh array, so the grid cannot change the
            ' wrapper's list.
            Return New PropertyDescriptorCollection(Me.m_lstPropertyDescriptors.ToArray, True)
        End Function

#End Region

#Region "ICustomTypeDescriptor.GetAttributes"

        Public Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
            ' Passing True as the last argument makes TypeDescriptor describe the wrapped object
            ' without asking that object's own ICustomTypeDescriptor.
            Return TypeDescriptor.GetAttributes(Me.m_objSelectedObject, True)
        End Function

#End Region

#Region "ICustomTypeDescriptor.GetClassName"

        Public Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
            Return TypeDescriptor.GetClassName(Me.m_objSelectedObject, True)
        End Function

#End Region

#Region "ICustomTypeDescriptor.GetComponentName"

        Public Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
            Return TypeDescriptor.GetComponentName(Me.m_objSelectedObject, True)
        End Function

#End Region

#Region "ICustomTypeDescriptor.GetConverter"

        Public Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
            Return TypeDescriptor.GetConverter(Me.m_objSelectedObject, True)
        End Function

#End Region

#Region "ICustomTypeDescriptor.GetDefaultEvent"

        Public Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
            Return TypeDescriptor.GetDefaultEvent(Me.m_objSelectedObject, True)
        End Function

#End Region

#Region "ICustomTypeDescriptor.GetDefaultProperty"

        Public Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
            Return TypeDescriptor.GetDefaultProperty(Me.m_objSelectedObject, True)
        End Function

#End Region

#Region "ICustomTypeDescriptor.GetEditor"

        Public Function GetEditor(editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor
            Return TypeDescriptor.GetEditor(Me.m_objSelectedObject, editorBaseType, True)
        End Function

#End Region

#Region "ICustomTypeDescriptor.GetEvents"

        Public Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
            Return TypeDescriptor.GetEvents(Me.m_objSelectedObject, True)
        End Function

        Public Function GetEvents(attributes() As Attribute) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
            Return TypeDescriptor.GetEvents(Me.m_objSelectedObject, attributes, True)
        End Function

#End Region

#Region "ICustomTypeDescriptor.GetPropertyOwner"

        ''' <summary>
        ''' Returns the real object, not the wrapper, so the descriptors, which came from that
        ''' object, read and write its values.
        ''' </summary>
        Public Function GetPropertyOwner(pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
            Return Me.m_objSelectedObject
        End Function

#End Region

        ''' <summary>
        ''' Rebuilds the list from the wrapped object's properties: all of them when there is no
        ''' filter, otherwise only those whose name or description contains the filter, ignoring
        ''' case.
        ''' </summary>
        Private Sub RefreshProperties()

            Me.m_lstPropertyDescriptors.Clear()

            If String.IsNullOrEmpty(Me.m_strPropertyFilter) Then

                Dim pd As PropertyDescriptor

                For Each pd In TypeDescriptor.GetProperties(Me.m_objSelectedObject)
                    Me.m_lstPropertyDescriptors.Add(pd)
                Next

            Else

                For Each pd As PropertyDescriptor In TypeDescriptor.GetProperties(Me.m_objSelectedObject)

                    ' Example: filter "col" keeps BackColor and ForeColor by name; a property
                    ' named Width is kept only if its description text contains "col".
                    If pd.Name.ToLower.Contains(Me.m_strPropertyFilter.ToLower) Then

                        Me.m_lstPropertyDescriptors.Add(pd)

                    ElseIf Me.FilterDescription(pd, Me.m_strPropertyFilter, False) Then

                        Me.m_lstPropertyDescriptors.Add(pd)

                    End If

                Next

            End If

        End Sub

        ''' <summary>
        ''' Decides on the first DescriptionAttribute found: True if its text contains strText,
        ''' ignoring case, and False otherwise; blnDefault is returned only when the property has no
        ''' such attribute.
        ''' </summary>
        Private Function FilterDescription(ByVal pdProperty As PropertyDescriptor, ByVal strText As String, ByVal blnDefault As Boolean) As Boolean

            Dim att As Attribute

            For Each att In pdProperty.Attributes

                ' Attributes derived from DescriptionAttribute are looked at as well.
                If TypeOf att Is DescriptionAttribute Then

                    If DirectCast(att, DescriptionAttribute).Description.ToLower.Contains(strText.ToLower) Then

                        Return True

                    Else

                        Return False

                    End If

                End If

            Next att

            Return blnDefault

        End Function

    End Class

#Region "ComponentModel"

    <DefaultValue("")> Public Property PropertyFilter() As String

        Get
            Return Me.m_strPropertyFilter
        End Get

        Set(value As String)
            If Object.Equals(Me.m_strPropertyFilter, value) Then
                Return
            End If

            ' Stored before the reselect below, because the new wrapper copies its filter from
            ' this field.
            Me.m_strPropertyFilter = value

            If Me.m_owWrapper IsNot Nothing Then
                Me.m_owWrapper.PropertyFilter = value
            End If

            ' A new wrapper makes the grid read the filtered list again (Mono's Refresh selects again what
            ' the grid holds, which its entries have swapped for the wrapped object).
            Me.SelectedObject = Me.SelectedObject
        End Set

    End Property
    Private m_strPropertyFilter As String = String.Empty

    ''' <summary>
    ''' Hides the base property: callers read and write the real object while the base grid is given
    ''' the wrapper.
    ''' </summary>
    <DefaultValue(GetType(Object), Nothing)>
    Public Overloads Property SelectedObject() As Object

        Get
            ' Unwraps the object, so callers never see the ObjectWrapper.
            If Me.m_owWrapper IsNot Nothing Then

                Return Me.m_owWrapper.SelectedObject

            End If

            Return Nothing
        End Get

        Set(value As Object)
            If value Is Nothing Then

                Me.m_owWrapper = Nothing
                MyBase.SelectedObject = Nothing

                Return

            End If

            ' A fresh wrapper is made on every assignment, even of the same object, which is what
            ' the PropertyFilter setter relies on to reload the grid.
            Me.m_owWrapper = New ObjectWrapper(value)
            ' With an empty filter this equals the wrapper's own value, so no second rebuild
            ' happens.
            Me.m_owWrapper.PropertyFilter = Me.m_strPropertyFilter

            MyBase.SelectedObject = Me.m_owWrapper

        End Set
    End Property
    ''' <summary>
    ''' Wrapper currently given to the base grid; Nothing exactly when no object is selected.
    ''' </summary>
    Private Shadows m_owWrapper As ObjectWrapper


#End Region

End Class
