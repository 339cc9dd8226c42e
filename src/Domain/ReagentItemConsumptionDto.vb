Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>
    ''' One batch line of a consumption. ItCode, DocNo, DocType and ItcSlno, together with the
    ''' consumption's outlet, pick the STOCK row to lower. Qty takes whole units off it and Loose
    ''' takes loose ones, and the remaining values are copied to the saved line unchanged.
    ''' </summary>
    Public Class ReagentItemConsumptionDto
        Public Property ReAgConspItCode As String
        Public Property ReAgConspDocNo As String
        Public Property ReAgConspDocType As String
        Public Property ReAgConspItcSlno As String
        Public Property ReAgConspBatch As String
        Public Property ReAgConspExpiry As String
        Public Property ReAgConspPurType As String
        Public Property ReAgConspBreakable As String
        Public Property ReAgConspPRate As Double
        Public Property ReAgConspStrip As Double
        Public Property ReAgConspPack As Double
        Public Property ReAgConspBrkQty As Double
        Public Property ReAgConspQty As Double
        Public Property ReAgConspLoose As Double
        Public Property ReAgConspAmount As Double
    End Class

End Namespace
