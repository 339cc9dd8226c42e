Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' xUnit makes a new instance for every test, so each test gets a fresh browser with its own
''' cookies and starts from the Seed rows. The assembly turns off parallel runs because all tests
''' share one database.
''' </summary>
Public MustInherit Class PageTest
    Protected ReadOnly browser As New Browser

    Protected Sub New()
        Browser.Seed()
    End Sub

    ' Signs in and processes the last two days.
    Protected Sub ProcessBills()
        browser.SignIn()
        ' The button posts the dates filled in at sign-in. With nothing saved these are the day
        ' before yesterday and yesterday, which cover all three seeded bill lines.
        browser.PostBack("btnLoad")
    End Sub

    Protected Shared Sub SaveConsumptionUpTo(ByVal offset As Integer)
        ' The date is written in yyyy-MM-dd because GetConspDate parses exactly that form. An
        ' offset of −3 makes the next consumption date the day before yesterday.
        Browser.Sql("INSERT INTO REAGENT_CONSUMPTION (HO_CODE, OU_CODE, US_CODE, RC_CONSPDATE, RC_TOTAMOUNT) VALUES ('H1', 'OU1', 'U1', @d, 0)", "@d", Browser.Day(offset, "yyyy-MM-dd"))
    End Sub

    ' Whole and loose units left on batches D1, D2 and D3.
    Protected Shared Function Stock() As String
        ' The seed gives "3,0|5,5|20,0". Ordering by ITC_DOCNO puts D1, D2 and D3 in that order.
        Return Browser.Sql("SELECT group_concat(ITN_QTY || ',' || ITN_LOOSE, '|') FROM (SELECT * FROM STOCK ORDER BY ITC_DOCNO)")
    End Function
End Class

Public Class OpenThePage
    Inherits PageTest

    <Fact>
    Public Sub WithoutSignInItSendsToTheSignInPage()
        ' HttpClient follows the redirect made by CheckSession, so Path is where the client
        ' finally landed.
        browser.Open(Browser.PagePath)
        Assert.Equal("/Login.aspx", browser.Path)
    End Sub

    <Fact>
    Public Sub ShowsTheOutletAndTheNextConsumptionDate()
        ' A consumption saved three days ago makes GetConspDate return the day before yesterday,
        ' and the test expects both date fields to hold that one day.
        SaveConsumptionUpTo(-3)
        browser.SignIn()
        Assert.Equal(Browser.PagePath, browser.Path)
        Assert.Contains("value=""Main Lab Store""", browser.Html)
        Assert.Equal("OU1", browser.Field("hdnOutlet"))
        Assert.Equal(Browser.Day(-2), browser.Field("txtFromDate"))
        Assert.Equal(Browser.Day(-2), browser.Field("txtToDate"))
    End Sub

    <Fact>
    Public Sub WithNoConsumptionSavedItTakesTheDayBeforeYesterdayAndYesterday()
        ' With no consumption saved, GetConspDate returns "NODATA", and the test expects the from
        ' and to dates to be the day before yesterday and yesterday.
        browser.SignIn()
        Assert.Equal(Browser.Day(-2), browser.Field("txtFromDate"))
        Assert.Equal(Browser.Day(-1), browser.Field("txtToDate"))
    End Sub

    <Fact>
    Public Sub OutsideACentralHospitalItWritesTheLog()
        ' Expects the log to be App.log beside the test database. Deleting it first means the
        ' assertion only sees lines from this run.
        Dim log As String = Path.Combine(Path.GetDirectoryName(Environment.GetEnvironmentVariable("TEST_DB")), "App.log")
        File.Delete(log)
        ' HS_CENTRAL other than 'Y' makes SettingsBLL report CentralHospital as False.
        Browser.Sql("UPDATE HOSPITAL_SETTINGS SET HS_CENTRAL = 'N'")
        browser.SignIn()
        Assert.Contains("Work only on Multi Hospital Concept", File.ReadAllText(log))
        Assert.DoesNotContain(Browser.Day(-1), browser.Html)
    End Sub
End Class

Public Class ProcessPeriod
    Inherits PageTest

    <Fact>
    Public Sub ListsTheBillLinesOfThePeriod()
        ProcessBills()
        Assert.Contains("Result Entered from " & Browser.Day(-2, "dd-MMM-yyyy") & " To " & Browser.Day(-1, "dd-MMM-yyyy"), browser.Html)
        ' The seed holds the descriptions in upper case, but the test expects them in title case
        ' on the page.
        Assert.Contains("Fasting Glucose", browser.Html)
        Assert.Contains("Widal Slide", browser.Html)
        Assert.Contains("ChagePageView();", browser.Html)
    End Sub

    ''' <summary>
    ''' Each row gives the to-date text, or an integer offset from today; the from date stays at the
    ''' day before yesterday. An offset of −3 falls before that from date, 0 is today and 1 is
    ''' tomorrow, and day 32 does not exist in dd/MM/yyyy.
    ''' </summary>
    <Theory>
    <InlineData("", "Enter to date")>
    <InlineData("32/12/2026", "Error in to date")>
    <InlineData("-3", "To date cannot be greater than from date")>
    <InlineData("0", "Cannot do consumption on current date")>
    <InlineData("1", "Cannot do consumption on future date")>
    Public Sub WarnsOfABadToDate(ByVal toDate As String, ByVal warning As String)
        browser.SignIn()
        Dim offset As Integer
        ' Integer.TryParse sorts offsets from literal text; the empty string fails to parse and is
        ' posted as it stands.
        browser.SetDates(Browser.Day(-2), If(Integer.TryParse(toDate, offset), Browser.Day(offset), toDate))
        browser.PostBack("btnLoad")
        Assert.Contains("ShowError('Warning','" & warning, browser.Html)
        Assert.DoesNotContain("Result Entered", browser.Html)
    End Sub

    <Fact>
    Public Sub WarnsOfAFromDateBeforeTheNextConsumptionDate()
        ' A save for the day before yesterday moves the next consumption date to yesterday, so a
        ' from date of the day before yesterday comes too early.
        SaveConsumptionUpTo(-2)
        browser.SignIn()
        browser.SetDates(Browser.Day(-2), Browser.Day(-1))
        browser.PostBack("btnLoad")
        Assert.Contains("ShowError('Warning','Auto requisition already done upto " & Browser.Day(-1), browser.Html)
    End Sub

    <Fact>
    Public Sub AnEmptyPeriodFindsNoData()
        Browser.Sql("DELETE FROM LAB_BILL_LINE")
        ProcessBills()
        Assert.Contains("ShowError('Warning','No data found')", browser.Html)
    End Sub
End Class

Public Class SelectBills
    Inherits PageTest

    <Fact>
    Public Sub ShowsTheReagentItemsOfTheTickedLinesWithTheirSummedQuantity()
        ProcessBills()
        ' Lines are listed by date, so rows 0 and 1 are S1 (PD1, quantity 1) and S2 (PD2, quantity
        ' 2). GetReAgentConspData then gives IT1 2×1 + 1×2 = 4 and IT2 3×2 = 6.
        browser.PostBack("btnSelect=Select Bills", {0, 1})
        Assert.Contains("<td>Glucose Reagent</td><td style='text-align:right;padding-right:10px;'>4</td>", browser.Html)
        Assert.Contains("<td>Cholesterol Kit</td><td style='text-align:right;padding-right:10px;'>6</td>", browser.Html)
        Assert.Contains("SetDialog();", browser.Html)
    End Sub

    <Fact>
    Public Sub WithNoLineTickedItWarns()
        ProcessBills()
        browser.PostBack("btnSelect=Select Bills")
        Assert.Contains("ShowError('Warning','Please select any bill ')", browser.Html)
        Assert.DoesNotContain("SetDialog();", browser.Html)
    End Sub
End Class

Public Class ItemBatches
    Inherits PageTest

    <Fact>
    Public Sub SpreadsTheQuantityOverTheBatchesEarliestExpiryFirst()
        browser.SignIn()
        ' IT1 needs 4 at OU1. BT1 expires first and holds 3 whole units, so the test expects 3.0
        ' there and the remaining 1 on BT2.
        Dim rows As String = Regex.Unescape(browser.PageMethod("getItemDetails", "{""Code"":""IT1"",""Qty"":""4"",""OuCode"":""OU1""}"))
        Assert.Matches("BT1.*id='hdnConspQty' runat='server' value='3.0'.*BT2.*id='hdnConspQty' runat='server' value='1'", rows)
    End Sub

    <Fact>
    Public Sub TakesTheWholeOfABatchWithTenLooseUnits()
        browser.SignIn()
        ' Leaves D1 with one whole unit, ten loose units and a break quantity of 20, and expects
        ' BT1 to show 1.10 and BT2 2.5.
        Browser.Sql("UPDATE STOCK SET ITN_QTY = 1, ITN_LOOSE = 10, ITN_BREAKQTY = 20 WHERE ITC_DOCNO = 'D1'")
        Dim rows As String = Regex.Unescape(browser.PageMethod("getItemDetails", "{""Code"":""IT1"",""Qty"":""4"",""OuCode"":""OU1""}"))
        Assert.Matches("BT1.*value='1\.10'.*BT2.*value='2\.5'", rows)
    End Sub

    <Fact>
    Public Sub AnItemWithoutStockHasNoData()
        browser.SignIn()
        ' With no stock left for IT2, GetReAgentConspItemDetails finds no batches, and the reply
        ' expected is NoData.
        Browser.Sql("DELETE FROM STOCK WHERE IT_CODE = 'IT2'")
        Assert.Equal("{""d"":""NoData""}", browser.PageMethod("getItemDetails", "{""Code"":""IT2"",""Qty"":""6"",""OuCode"":""OU1""}"))
    End Sub
End Class

Public Class SaveConsumption
    Inherits PageTest

    ''' <summary>
    ''' Builds one JSON entry for InsertEntry, dated yesterday, at outlet OU1, with document type
    ''' GRN and serial 1 fixed.
    ''' </summary>
    Private Shared Function Batch(ByVal itCode As String, ByVal docNo As String, ByVal purType As String, ByVal rate As String, ByVal strip As String,
                                  ByVal pack As String, ByVal breakQty As String, ByVal qty As String) As String
        Return String.Format("{{""OuCode"":""OU1"",""ConspMHHospDate"":""{0}"",""ItCode"":""{1}"",""DocNo"":""{2}"",""DocType"":""GRN"",""ItcSlno"":""1"",""Batch"":""B"",""Expiry"":""2027-01-01""," &
                             """PurType"":""{3}"",""PRate"":""{4}"",""Strip"":""{5}"",""Pack"":""{6}"",""Break"":""Y"",""BrkQty"":""{7}"",""Qty"":""{8}""}}",
                             Browser.Day(-1), itCode, docNo, purType, rate, strip, pack, breakQty, qty)
    End Function

    <Fact>
    Public Sub PricesByPurchaseTypeTakesTheStockOffAndMovesTheDateOn()
        browser.SignIn()
        Dim data As String = String.Join(",", Batch("IT1", "D1", "N", "10", "1", "1", "10", "1.5"), Batch("IT1", "D2", "B", "100", "10", "2", "10", "1.2"),
                                         Batch("IT2", "D3", "S", "50", "5", "1", "0", "2.1"))
        Assert.Equal("{""d"":""Success""}", browser.PageMethod("InsertEntry", "{""Data"":[" & data & "]}"))
        ' The three line amounts, 15, 6 and 30, add up to the 51 expected as the header total
        ' below.
        Assert.Equal("15.0|6.0|30.0", Browser.Sql("SELECT group_concat(ITN_AMOUNT, '|') FROM (SELECT * FROM REAGENT_CONSUMPTION_ITEM ORDER BY ITC_DOCNO)"))
        Assert.Equal(51.0, Browser.Sql("SELECT RC_TOTAMOUNT FROM REAGENT_CONSUMPTION"))
        ' The figures fit whole units before the point and loose units after it. D1 is 3−1 = 2
        ' whole, and 0−5 loose breaks one whole of 10 to leave 1,5. D3's break quantity of 0
        ' counts as 1, so 0−1 loose breaks one whole to leave 17,0.
        Assert.Equal("1,5|4,3|17,0", Stock())
        ' The consumption saved for yesterday moves the next from date to today.
        Assert.Contains("""FrmDate"":""" & Browser.Day(0) & """", browser.PageMethod("GetLastConspDate", "{}"))
    End Sub

    <Fact>
    Public Sub ABatchNotInStockSavesNothing()
        browser.SignIn()
        ' D9 has no STOCK row, so the second entry throws and the rollback also undoes D1's update
        ' made in the same transaction.
        Dim data As String = String.Join(",", Batch("IT1", "D1", "N", "10", "1", "1", "10", "1"), Batch("IT1", "D9", "N", "10", "1", "1", "10", "1"))
        Assert.Equal("{""d"":""Failure""}", browser.PageMethod("InsertEntry", "{""Data"":[" & data & "]}"))
        Assert.Equal(0L, Browser.Sql("SELECT COUNT(*) FROM REAGENT_CONSUMPTION"))
        Assert.Equal("3,0|5,5|20,0", Stock())
    End Sub
End Class

Public Class AutoConsumption
    Inherits PageTest

    <Fact>
    Public Sub SpreadsTheQuantitiesOverTheBatchesAndSaves()
        ProcessBills()
        browser.PostBack("btnAutoConsp=Auto", {0, 1})
        Assert.Contains("ShowError('Info','Data saved sucessfully')", browser.Html)
        ' S1 and S2 need 4 of IT1 and 6 of IT2. Earliest expiry first empties D1 (3), takes 1 from
        ' D2, and takes 6 of D3's 20.
        Assert.Equal("0,0|4,5|14,0", Stock())
        Assert.Equal(95.0, Browser.Sql("SELECT RC_TOTAMOUNT FROM REAGENT_CONSUMPTION"))
        Assert.DoesNotContain("tblConspItem", browser.Html)
        Assert.Equal(Browser.Day(0), browser.Field("txtFromDate"))
    End Sub

    <Fact>
    Public Sub TakesTheWholeOfABatchWithTenLooseUnits()
        ' D1 becomes one whole unit and ten loose units with a break quantity of 20, which the
        ' expected stock shows emptied, with the rest of IT1's 4 taken from D2.
        Browser.Sql("UPDATE STOCK SET ITN_QTY = 1, ITN_LOOSE = 10, ITN_BREAKQTY = 20 WHERE ITC_DOCNO = 'D1'")
        ProcessBills()
        browser.PostBack("btnAutoConsp=Auto", {0, 1})
        Assert.Equal("0,0|3,0|14,0", Stock())
    End Sub

    <Fact>
    Public Sub ShowsWhatTheStockCouldNotCover()
        ' With D3 cut to 4 and only S2 ticked, IT2 needs 6 and is 2 short, while IT1's need of 2
        ' comes from D1 (3 becomes 1).
        Browser.Sql("UPDATE STOCK SET ITN_QTY = 4 WHERE ITC_DOCNO = 'D3'")
        ProcessBills()
        browser.PostBack("btnAutoConsp=Auto", {1})
        Assert.Contains("<td>Cholesterol Kit</td><td style='text-align:right;'>6.00</td><td style='text-align:right;padding:right:10px;'>2.00</td>", browser.Html)
        Assert.DoesNotContain("<td>Glucose Reagent</td>", browser.Html)
        Assert.Contains("SetDialogOpen();", browser.Html)
        Assert.Equal("1,0|5,5|0,0", Stock())
    End Sub

    <Fact>
    Public Sub WithNoLineTickedItWarns()
        ProcessBills()
        browser.PostBack("btnAutoConsp=Auto")
        Assert.Contains("ShowError('Warning','Please select any bill ')", browser.Html)
    End Sub

    <Fact>
    Public Sub WithoutStockThereIsNothingToConsume()
        ' With no batches at all, nothing is consumed and no header row is written.
        Browser.Sql("DELETE FROM STOCK")
        ProcessBills()
        browser.PostBack("btnAutoConsp=Auto", {0})
        Assert.Contains("ShowError('Warning','No item found for consumption')", browser.Html)
        Assert.Equal(0L, Browser.Sql("SELECT COUNT(*) FROM REAGENT_CONSUMPTION"))
    End Sub
End Class

Public Class NextConsumptionDates
    Inherits PageTest

    <Fact>
    Public Sub AreTheDayAfterTheLastConsumptionAndTheNext()
        ' The saved day three days back gives a from date of the day before yesterday, and the
        ' expected to date is yesterday.
        SaveConsumptionUpTo(-3)
        browser.SignIn()
        Assert.Equal("{""d"":{""FrmDate"":""" & Browser.Day(-2) & """,""ToDate"":""" & Browser.Day(-1) & """}}", browser.PageMethod("GetLastConspDate", "{}"))
    End Sub

    <Fact>
    Public Sub OutsideACentralHospitalAreYesterdayAndToday()
        ' Outside a central hospital, the expected reply is yesterday and today, with no
        ' consumption saved.
        Browser.Sql("UPDATE HOSPITAL_SETTINGS SET HS_CENTRAL = 'N'")
        browser.SignIn()
        Assert.Equal("{""d"":{""FrmDate"":""" & Browser.Day(-1) & """,""ToDate"":""" & Browser.Day(0) & """}}", browser.PageMethod("GetLastConspDate", "{}"))
    End Sub
End Class

Public Class CancelAndBack
    Inherits PageTest

    <Theory>
    <InlineData("BackButton")>
    <InlineData("CancelButton")>
    Public Sub ClearTheListAndReturnToTheStartView(ByVal button As String)
        ProcessBills()
        browser.PostBack(button)
        Assert.DoesNotContain("Fasting Glucose", browser.Html)
        Assert.Contains("changeToPageLoadView();", browser.Html)
    End Sub
End Class
