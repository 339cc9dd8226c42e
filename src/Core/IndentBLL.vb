Imports System.Data
Imports System.Data.Common
Imports System.Globalization
Imports Cylaza.Mediware.CAS.Domain

Namespace Cylaza.Mediware.CAS.Core

    Public Class IndentBLL

        ''' <summary>
        ''' Dates are sent to and read from the database in this text form, so text comparisons such
        ''' as BETWEEN and MAX order them the same way as the dates themselves.
        ''' </summary>
        Private Const DbDate As String = "yyyy-MM-dd"

        ''' <summary>
        ''' Builds a new SettingsBLL on each call; when no settings row exists, the DTO's default
        ''' decimal count is what comes back.
        ''' </summary>
        Public Function GetHospitalSettings() As HospitalSettingsDto
            Return New SettingsBLL().GetHospitalSettings()
        End Function

        Public Function GetOutletsList(ByVal ouCode As String) As DataRowCollection
            ' Hands back the table's Rows, which hold the OUTLET rows whose code equals ouCode, or
            ' none.
            Return DataAccess.GetTable("SELECT OU_CODE, OUC_DESC FROM OUTLET WHERE OU_CODE = @ou", "@ou", ouCode).Rows
        End Function

        ' The next consumption date ("dd/MM/yyyy"): the day after the latest one saved for the hospital; "NODATA" while none is saved.
        Public Function GetConspDate(ByVal hoCode As String) As String
            ' MAX always yields exactly one row, holding NULL when the hospital has no saved
            ' consumption, so Rows(0) exists and only its value needs checking.
            Dim table As DataTable = DataAccess.GetTable("SELECT MAX(RC_CONSPDATE) FROM REAGENT_CONSUMPTION WHERE HO_CODE = @ho", "@ho", hoCode)
            If IsDBNull(table.Rows(0)(0)) Then Return "NODATA"
            ' ParseExact needs the stored value in exactly the DbDate form; SaveConsumptionUpTo in
            ' the tests and InsertReagentItemConsumption both write that form. A latest saved day
            ' of three days ago gives the day before yesterday.
            Dim lastDate As DateTime = DateTime.ParseExact(CStr(table.Rows(0)(0)), DbDate, CultureInfo.InvariantCulture)
            Return lastDate.AddDays(1).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
        End Function

        ' The lab bill lines dated from ReAgConspFromDate to ReAgConspToDate, one row a test line.
        Public Function GetReAgentConspList(ByVal consumption As ReagentConsumptionDto) As DataTable
            ' date() cuts any time part from BMD_DATE, and BETWEEN includes both bounds, so a line
            ' on the to date itself is listed. Only the date part of the DTO's DateTime values is
            ' used. The ordering puts earlier days first, so the seed's line S1 from two days ago
            ' comes before S2 and S3.
            Return DataAccess.GetTable("SELECT BM_NO, BMC_SLNO, BMD_DATE, PT_NO, PTC_PTNAME, PCC_DESC, PC_CODE, PDC_DESC, TSC_PDCODESUB, SUB_PDC_DESC, PDN_QTY, PDN_RATE " &
                                       "FROM LAB_BILL_LINE WHERE date(BMD_DATE) BETWEEN @from AND @to ORDER BY BMD_DATE, BM_NO, BMC_SLNO, TSC_PDCODESUB",
                                       "@from", consumption.ReAgConspFromDate.ToString(DbDate, CultureInfo.InvariantCulture),
                                       "@to", consumption.ReAgConspToDate.ToString(DbDate, CultureInfo.InvariantCulture))
        End Function

        ' The reagent items that the ticked lines' tests use: the item's quantity a test times the line's PDN_QTY, summed over the lines.
        Public Function GetReAgentConspData(ByVal consumption As ReagentConsumptionDto) As DataTable
            ' Holds one row for each reagent item; IT_CODE is the primary key so that Rows.Find
            ' can locate an item that an earlier line already added.
            Dim result As New DataTable
            result.Columns.Add("IT_CODE", GetType(String))
            result.Columns.Add("ITC_DESC", GetType(String))
            result.Columns.Add("RCN_CONSUMPTION", GetType(Double))
            result.PrimaryKey = New DataColumn() {result.Columns("IT_CODE")}
            Using connection As DbConnection = DataAccess.Open()
                ' ReAgConspBmcSlno and ReAgConspProCat are read at the same index, so the ProCat
                ' list needs at least as many entries. All lines share the one connection opened
                ' above.
                For i As Integer = 0 To consumption.ReAgConspBmcSlno.Count - 1
                    Dim items As DataTable = DataAccess.GetTable(connection,
                        "SELECT r.IT_CODE, i.ITC_DESC, r.RCN_QTY * l.PDN_QTY AS QTY FROM LAB_BILL_LINE l " &
                        "JOIN REAGENT r ON r.TSC_PDCODESUB = l.TSC_PDCODESUB JOIN ITEM i ON i.IT_CODE = r.IT_CODE " &
                        "WHERE l.BMC_SLNO = @slno AND l.TSC_PDCODESUB = @pd ORDER BY r.IT_CODE",
                        "@slno", consumption.ReAgConspBmcSlno(i), "@pd", consumption.ReAgConspProCat(i))
                    ' A line whose test has no REAGENT rows, like PD3 in the seed, brings back no
                    ' items and adds nothing.
                    For Each item As DataRow In items.Rows
                        ' Sums per item across lines. For seed lines S1 (PD1, quantity 1) and S2
                        ' (PD2, quantity 2), IT1 gets 2×1 + 1×2 = 4 and IT2 gets 3×2 = 6.
                        Dim row As DataRow = result.Rows.Find(item("IT_CODE"))
                        If row Is Nothing Then
                            result.Rows.Add(item("IT_CODE"), item("ITC_DESC"), item("QTY"))
                        Else
                            row("RCN_CONSUMPTION") = CDbl(row("RCN_CONSUMPTION")) + CDbl(item("QTY"))
                        End If
                    Next
                Next
            End Using
            Return result
        End Function

        ' The item's batches at the outlet that still hold stock, earliest expiry first.
        Public Function GetReAgentConspItemDetails(ByVal itCode As String, ByVal ouCode As String) As DataTable
            ' A batch is listed when it has whole or loose units left. Ties on expiry are broken
            ' by document and serial number, so the order stays the same from call to call. In the
            ' seed, IT1's BT1 expires before BT2, so BT1 comes first.
            Return DataAccess.GetTable("SELECT s.SUC_NAME, i.ITC_DESC, s.ITN_QTY, s.ITN_LOOSE, s.ITC_BATCHNO, s.ITD_EXPDATE, s.IT_CODE, s.ITC_DOCNO, s.ITC_DOCTYPE, s.ITC_SLNO, " &
                                       "s.ITC_PURTYPE, s.ITN_PRATE, s.ITN_STRIP, s.ITN_PACK, s.ITC_BREAKABLE, s.ITN_BREAKQTY FROM STOCK s JOIN ITEM i ON i.IT_CODE = s.IT_CODE " &
                                       "WHERE s.IT_CODE = @it AND s.OU_CODE = @ou AND (s.ITN_QTY > 0 OR s.ITN_LOOSE > 0) ORDER BY s.ITD_EXPDATE, s.ITC_DOCNO, s.ITC_SLNO",
                                       "@it", itCode, "@ou", ouCode)
        End Function

        ' Saves the consumption with its lines and takes each line's quantity off its batch, all in one transaction.
        Public Function InsertReagentItemConsumption(ByVal consumption As ReagentConsumptionDto) As Boolean
            ' One connection carries the header, every stock read, update and line insert, and the
            ' transaction that binds them.
            Using connection As DbConnection = DataAccess.Open()
                Using transaction As DbTransaction = connection.BeginTransaction()
                    Try
                        ' last_insert_rowid() returns the row id SQLite gave the header just
                        ' inserted; each line stores it as RC_NO.
                        Dim header As DbCommand = DataAccess.Command(connection,
                            "INSERT INTO REAGENT_CONSUMPTION (HO_CODE, OU_CODE, US_CODE, RC_CONSPDATE, RC_TOTAMOUNT) VALUES (@ho, @ou, @us, @date, @total); SELECT last_insert_rowid();",
                            "@ho", consumption.ReAgConspHoCode, "@ou", consumption.ReAgConspOuCode, "@us", consumption.ReAgConspUsCode,
                            "@date", consumption.ReAgConspMHHospDate.ToString(DbDate, CultureInfo.InvariantCulture), "@total", consumption.ReAgConspTotAmount)
                        ' Every command made on this connection is given the transaction, so its
                        ' work commits or rolls back with the rest.
                        header.Transaction = transaction
                        Dim rcNo As Long = Convert.ToInt64(header.ExecuteScalar())
                        For Each item As ReagentItemConsumptionDto In consumption.ReAgConspItem
                            ' These five key parameters pick one STOCK row. The same array is used
                            ' by the read and the update, so both touch the same batch.
                            Dim batch As Object() = {"@it", item.ReAgConspItCode, "@docno", item.ReAgConspDocNo, "@doctype", item.ReAgConspDocType, "@slno", item.ReAgConspItcSlno, "@ou", consumption.ReAgConspOuCode}
                            Dim stock As DbCommand = DataAccess.Command(connection,
                                "SELECT ITN_QTY, ITN_LOOSE, ITN_BREAKQTY FROM STOCK WHERE IT_CODE = @it AND ITC_DOCNO = @docno AND ITC_DOCTYPE = @doctype AND ITC_SLNO = @slno AND OU_CODE = @ou", batch)
                            stock.Transaction = transaction
                            Dim qty, loose, breakQty As Double
                            ' The read runs inside the transaction, so if one batch appears twice
                            ' in ReAgConspItem, the second pass sees the counts the first pass
                            ' already wrote.
                            Using reader As DbDataReader = stock.ExecuteReader()
                                ' A missing batch throws here; the Catch below then rolls back
                                ' every earlier line, and the header too.
                                If Not reader.Read() Then Throw New InvalidOperationException("No stock batch for item " & item.ReAgConspItCode)
                                qty = Convert.ToDouble(reader(0)) - item.ReAgConspQty
                                loose = Convert.ToDouble(reader(1)) - item.ReAgConspLoose
                                ' A stored break quantity of 0 or less counts as 1, so the
                                ' division below never divides by zero.
                                breakQty = Math.Max(Convert.ToDouble(reader(2)), 1)
                            End Using
                            If loose < 0 Then
                                ' Breaks just enough whole units into loose ones to bring loose
                                ' back to zero or above, and below breakQty. For example, with
                                ' stock 5 whole and 5 loose, break 10, taking 1 whole and 7 loose
                                ' gives loose −2 and broken 1. That leaves 3 whole and 8 loose.
                                Dim broken As Double = Math.Ceiling(-loose / breakQty)
                                qty -= broken
                                loose += broken * breakQty
                            End If
                            Dim update As DbCommand = DataAccess.Command(connection,
                                "UPDATE STOCK SET ITN_QTY = @qty, ITN_LOOSE = @loose WHERE IT_CODE = @it AND ITC_DOCNO = @docno AND ITC_DOCTYPE = @doctype AND ITC_SLNO = @slno AND OU_CODE = @ou",
                                New Object() {"@qty", qty, "@loose", loose}.Concat(batch).ToArray())
                            update.Transaction = transaction
                            update.ExecuteNonQuery()
                            Dim line As DbCommand = DataAccess.Command(connection,
                                "INSERT INTO REAGENT_CONSUMPTION_ITEM (RC_NO, IT_CODE, ITC_DOCNO, ITC_DOCTYPE, ITC_SLNO, ITC_BATCHNO, ITD_EXPDATE, ITC_PURTYPE, ITC_BREAKABLE, ITN_PRATE, ITN_STRIP, ITN_PACK, ITN_BREAKQTY, ITN_QTY, ITN_LOOSE, ITN_AMOUNT) " &
                                "VALUES (@rc, @it, @docno, @doctype, @slno, @batch, @expiry, @purtype, @breakable, @prate, @strip, @pack, @brkqty, @qty, @loose, @amount)",
                                "@rc", rcNo, "@it", item.ReAgConspItCode, "@docno", item.ReAgConspDocNo, "@doctype", item.ReAgConspDocType, "@slno", item.ReAgConspItcSlno,
                                "@batch", item.ReAgConspBatch, "@expiry", item.ReAgConspExpiry, "@purtype", item.ReAgConspPurType, "@breakable", item.ReAgConspBreakable,
                                "@prate", item.ReAgConspPRate, "@strip", item.ReAgConspStrip, "@pack", item.ReAgConspPack, "@brkqty", item.ReAgConspBrkQty,
                                "@qty", item.ReAgConspQty, "@loose", item.ReAgConspLoose, "@amount", item.ReAgConspAmount)
                            line.Transaction = transaction
                            line.ExecuteNonQuery()
                        Next
                        ' Commit comes only after every line has been written, so either the whole
                        ' consumption and all of its stock changes are kept, or none are.
                        transaction.Commit()
                        Return True
                    Catch ex As Exception
                        ' Any exception, whether a missing batch or a database error, ends here;
                        ' the caller gets only False, and the exception is not passed on.
                        transaction.Rollback()
                        Return False
                    End Try
                End Using
            End Using
        End Function

    End Class

End Namespace
