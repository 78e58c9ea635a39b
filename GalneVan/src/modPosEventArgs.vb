' Defines the event arguments that carry one scanned barcode to handlers. They hold its text and
' its BarCodeSymbology type from the Microsoft.PointOfService library. Values are set once by the
' constructor and are read-only afterwards.
Option Strict On
Option Explicit On
Option Infer Off

Imports Microsoft.PointOfService

Public Module modPosEventArgs

    Public Class ScannerEventArgs
        Inherits EventArgs

#Region "Instance Variables"

        Private _ScannerData As String
        Private _Symbology As BarCodeSymbology

#End Region

#Region "Accessors"

        Public ReadOnly Property ScannerData() As String
            Get
                Return _ScannerData
            End Get
        End Property

        Public ReadOnly Property Symbology() As BarCodeSymbology
            Get
                Return _Symbology
            End Get
        End Property

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Friend, so only code in this assembly can create these arguments. Both values are stored
        ''' exactly as passed, with no checks.
        ''' </summary>
        Friend Sub New(strBarcode As String, bcsType As BarCodeSymbology)
            _ScannerData = strBarcode
            _Symbology = bcsType
        End Sub

#End Region

    End Class

End Module
