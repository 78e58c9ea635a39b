Imports GalneVan

''' <summary>The till's byte links: the packets that tills send each other.</summary>
Public Class CommsTests

    <Fact>
    Public Sub NullableBooleanWrittenAbsentReadsBackAsNoValue()
        Using pcdOut As New PosCommsData()
            pcdOut.WriteBooleanNullable(Nothing)
            pcdOut.WriteBooleanNullable(True)
            Using pcdIn As New PosCommsData(pcdOut.GetPacket())
                Assert.Null(pcdIn.ReadBooleanNullable())
                Assert.True(pcdIn.ReadBooleanNullable())
            End Using
        End Using
    End Sub

End Class
