''' <summary>
''' Keeps the last N decimal samples in a fixed ring and reports their mean and spread. SaveSample
''' overwrites the oldest slot and wraps the write index. Valid becomes true once the ring has
''' wrapped, so every slot then holds a saved sample. Until then, Average and Variance still count
''' the zero-filled unused slots.
''' </summary>
Public Class clsCircularAverageBuffer
    Private m_adecSamples() As Decimal
    Private m_intWriteLocation As Integer
    Private m_blnValid As Boolean

    Public Sub New(ByVal intNumSamples As Integer)
        ReDim m_adecSamples(intNumSamples - 1)
    End Sub

    Public Sub SaveSample(ByVal decValue As Decimal)
        m_adecSamples(m_intWriteLocation) = decValue

        m_intWriteLocation += 1

        ' With 3 samples, writes go to slots 0, 1 and 2; the third write wraps the index to 0 and
        ' sets Valid.
        If m_intWriteLocation > (m_adecSamples.Length - 1) Then
            m_intWriteLocation = 0
            m_blnValid = True
        End If
    End Sub

    Public Sub Clear()
        m_intWriteLocation = 0
        For intLoop As Integer = 0 To (m_adecSamples.Length - 1)
            m_adecSamples(intLoop) = 0D
        Next
        m_blnValid = False
    End Sub

    Public ReadOnly Property Average() As Decimal
        Get
            Dim decSum As Decimal = 0D
            Dim decSample As Decimal
            For Each decSample In m_adecSamples
                decSum += decSample
            Next
            ' Divides by the slot count, not by how many samples have been saved.
            Return decSum / m_adecSamples.Length
        End Get
    End Property

    Public ReadOnly Property Variance() As Decimal
        Get
            Dim decMax As Decimal = m_adecSamples(0)
            Dim decMin As Decimal = m_adecSamples(0)
            Dim decSample As Decimal
            For Each decSample In m_adecSamples
                If decSample > decMax Then
                    decMax = decSample
                End If
                If decSample < decMin Then
                    decMin = decSample
                End If
            Next
            ' The result is the range of the stored values: the largest minus the smallest across
            ' all slots.
            Return decMax - decMin
        End Get
    End Property

    Public ReadOnly Property Valid() As Boolean
        Get
            Return m_blnValid
        End Get
    End Property
End Class
