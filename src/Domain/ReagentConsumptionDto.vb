Namespace Cylaza.Mediware.CAS.Domain

    Public Class ReagentConsumptionDto
        Public Property ReAgConspFromDate As DateTime
        Public Property ReAgConspToDate As DateTime
        Public Property ReAgConspMHHospDate As DateTime
        Public Property ReAgConspOuCode As String
        Public Property ReAgConspUsCode As String
        Public Property ReAgConspHoCode As String
        ''' <summary>
        ''' ReAgConspProCat and ReAgConspBmcSlno are read in step by index, so each bill line's
        ''' serial and test code must sit at the same position. All the lists start out empty rather
        ''' than Nothing.
        ''' </summary>
        Public Property ReAgConspProCat As New List(Of String)
        Public Property ReAgConspBmcSlno As New List(Of String)
        Public Property ReAgConspItem As New List(Of ReagentItemConsumptionDto)
        Public Property ReAgConspTotAmount As Double
    End Class

End Namespace
