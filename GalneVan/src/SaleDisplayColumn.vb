Option Explicit On
Option Infer Off
Option Strict On

Imports System.ComponentModel

''' <summary>
''' One column of SaleDisplayConfigurable (and of the entry boxes of SaleDisplayConfigurableEntry):
''' DataMember names the dtSaleLines column shown in it. It is a ProductDisplayColumn with the settings
''' that sale lines add.
''' </summary>
<ComponentModel.ToolboxItem(False), ComponentModel.DesignTimeVisible(False)>
Public Class SaleDisplayColumn
    Inherits ProductDisplayColumn

    ''' <summary>
    ''' A second column for PricePerItem columns: the lower of the two values is shown (the price
    ''' break price against the regular price).
    ''' </summary>
    Private m_DataMember2 As String = String.Empty
    <DefaultValue("")>
    Public Property DataMember2 As String
        Get
            Return m_DataMember2
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(m_DataMember2, value) Then
                m_DataMember2 = value
                RaisePropertyChanged()
            End If
        End Set
    End Property

    Private m_DisplayType As SaleDisplayColumnDisplayTypeEnum = SaleDisplayColumnDisplayTypeEnum.General
    <DefaultValue(GetType(SaleDisplayColumnDisplayTypeEnum), "General")>
    Public Property DisplayType As SaleDisplayColumnDisplayTypeEnum
        Get
            Return m_DisplayType
        End Get
        Set(ByVal value As SaleDisplayColumnDisplayTypeEnum)
            If Not Object.Equals(m_DisplayType, value) Then
                m_DisplayType = value
                RaisePropertyChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The line's notes are shown under this column, spanning it and the columns after it.
    ''' </summary>
    Private m_NotesColumn As Boolean = False
    <DefaultValue(False)>
    Public Property NotesColumn As Boolean
        Get
            Return m_NotesColumn
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(m_NotesColumn, value) Then
                m_NotesColumn = value
                RaisePropertyChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The SuppressWhenChild settings blank the cell on kit and option lines (lines with a parent):
    ''' always, when the line total is zero, or when the quantity is one.
    ''' </summary>
    Private m_SuppressWhenChild As Boolean = False
    <DefaultValue(False)>
    Public Property SuppressWhenChild As Boolean
        Get
            Return m_SuppressWhenChild
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(m_SuppressWhenChild, value) Then
                m_SuppressWhenChild = value
                RaisePropertyChanged()
            End If
        End Set
    End Property

    Private m_SuppressWhenChildAndPriceZero As Boolean = False
    <DefaultValue(False)>
    Public Property SuppressWhenChildAndPriceZero As Boolean
        Get
            Return m_SuppressWhenChildAndPriceZero
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(m_SuppressWhenChildAndPriceZero, value) Then
                m_SuppressWhenChildAndPriceZero = value
                RaisePropertyChanged()
            End If
        End Set
    End Property

    Private m_SuppressWhenChildAndQuantityOne As Boolean = False
    <DefaultValue(False)>
    Public Property SuppressWhenChildAndQuantityOne As Boolean
        Get
            Return m_SuppressWhenChildAndQuantityOne
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(m_SuppressWhenChildAndQuantityOne, value) Then
                m_SuppressWhenChildAndQuantityOne = value
                RaisePropertyChanged()
            End If
        End Set
    End Property

End Class
