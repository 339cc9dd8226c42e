Imports System.Data.Common
Imports System.Globalization
Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports System.Text.RegularExpressions
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' A user's browser against the program that tests/run.sh started (TEST_URL), and the rows of its test database (TEST_DB).
Public Class Browser
    Public Const PagePath As String = "/Indent/ReagentConsumption.aspx"
    Private Shared ReadOnly BaseUrl As String = Environment.GetEnvironmentVariable("TEST_URL")
    Private ReadOnly client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()})
    Private ReadOnly fields As New Dictionary(Of String, String)
    ' What the last request brought back: a page, an UpdatePanel's delta or a page method's JSON.
    Public Html As String
    Public Path As String

    ' The usual rows: a central hospital H1 whose lab consumes from outlet OU1, three bill lines the last two days,
    ' the reagents of their tests (none for PD3) and three batches in stock.
    Public Shared Sub Seed()
        Sql("DELETE FROM REAGENT_CONSUMPTION_ITEM; DELETE FROM REAGENT_CONSUMPTION; DELETE FROM STOCK; DELETE FROM REAGENT; DELETE FROM ITEM;
             DELETE FROM LAB_BILL_LINE; DELETE FROM OUTLET; DELETE FROM HOSPITAL; DELETE FROM HOSPITAL_SETTINGS;
             INSERT INTO HOSPITAL_SETTINGS VALUES (2, 'Y'); INSERT INTO HOSPITAL VALUES ('H1', 'OU1'); INSERT INTO OUTLET VALUES ('OU1', 'Main Lab Store');
             INSERT INTO ITEM VALUES ('IT1', 'Glucose Reagent'), ('IT2', 'Cholesterol Kit');
             INSERT INTO REAGENT VALUES ('PD1', 'IT1', 2), ('PD2', 'IT1', 1), ('PD2', 'IT2', 3);
             INSERT INTO LAB_BILL_LINE VALUES ('B1', 'S1', @d2, 'P1', 'JOHN DOE', 'PC1', 'BIOCHEMISTRY', 'GLUCOSE', 'PD1', 'FASTING GLUCOSE', 1, 100),
               ('B2', 'S2', @d1, 'P2', 'JANE ROE', 'PC1', 'BIOCHEMISTRY', 'LIPID', 'PD2', 'CHOLESTEROL', 2, 250),
               ('B3', 'S3', @d1, 'P3', 'RAM DAS', 'PC2', 'SEROLOGY', 'WIDAL', 'PD3', 'WIDAL SLIDE', 1, 80);
             INSERT INTO STOCK VALUES ('OU1', 'IT1', 'D1', 'GRN', '1', 'ACME', 'BT1', '2027-03-01', 'N', 10, 1, 1, 'Y', 10, 3, 0),
               ('OU1', 'IT1', 'D2', 'GRN', '1', 'ACME', 'BT2', '2027-06-01', 'B', 100, 10, 2, 'Y', 10, 5, 5),
               ('OU1', 'IT2', 'D3', 'GRN', '1', 'ACME', 'BT3', '2027-01-01', 'S', 50, 5, 1, 'N', 0, 20, 0);",
            "@d2", Day(-2, "yyyy-MM-dd"), "@d1", Day(-1, "yyyy-MM-dd"))
    End Sub

    ' Today plus offset days, in the given format.
    Public Shared Function Day(ByVal offset As Integer, Optional ByVal format As String = "dd/MM/yyyy") As String
        Return DateTime.Today.AddDays(offset).ToString(format, CultureInfo.InvariantCulture)
    End Function

    Public Shared Function Sql(ByVal text As String, ByVal ParamArray values() As Object) As Object
        Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("Mono.Data.Sqlite")
        Using connection As DbConnection = factory.CreateConnection()
            connection.ConnectionString = "Data Source=" & Environment.GetEnvironmentVariable("TEST_DB")
            connection.Open()
            Dim command As DbCommand = connection.CreateCommand()
            command.CommandText = text
            For i As Integer = 0 To values.Length - 1 Step 2
                Dim parameter As DbParameter = command.CreateParameter()
                parameter.ParameterName = values(i)
                parameter.Value = values(i + 1)
                command.Parameters.Add(parameter)
            Next
            Return command.ExecuteScalar()
        End Using
    End Function

    Public Function Open(ByVal relativePath As String) As String
        Return Keep(client.GetAsync(BaseUrl & relativePath).Result)
    End Function

    ' Signs in through the sign-in stand-in, which goes on to the page.
    Public Function SignIn(Optional ByVal user As String = "U1", Optional ByVal hoCode As String = "H1") As String
        Open("/Login.aspx")
        Dim data As New Dictionary(Of String, String)(fields) From {{"txtUser", user}, {"txtHospital", hoCode}, {"btnSignIn", "Sign in"}}
        Return Keep(client.PostAsync(BaseUrl & "/Login.aspx", New FormUrlEncodedContent(data)).Result)
    End Function

    ' A postback from inside the UpdatePanel as the page's script manager sends it: the form's fields, the dates as
    ' they stand, the ticked bill lines (0 the first) and the control that posts: a button's name=value, or an event target.
    Public Function PostBack(ByVal control As String, Optional ByVal ticked() As Integer = Nothing) As String
        Dim data As New Dictionary(Of String, String)(fields)
        Dim nameValue() As String = control.Split("="c)
        data("ScriptManager1") = "UpdatePanel1|" & nameValue(0)
        data("__ASYNCPOST") = "true"
        data("__EVENTTARGET") = If(nameValue.Length = 1, control, "")
        If nameValue.Length = 2 Then data(nameValue(0)) = nameValue(1)
        For Each line As Integer In If(ticked, New Integer() {})
            data(String.Format("RptrReorderSettings$ctl{0:00}$chkActive", line + 1)) = "on"
        Next
        Dim request As New HttpRequestMessage(HttpMethod.Post, BaseUrl & PagePath) With {.Content = New FormUrlEncodedContent(data)}
        request.Headers.Add("X-MicrosoftAjax", "Delta=true")
        Return Keep(client.SendAsync(request).Result)
    End Function

    Public Sub SetDates(ByVal fromDate As String, ByVal toDate As String)
        fields("txtFromDate") = fromDate
        fields("txtToDate") = toDate
    End Sub

    Public Function Field(ByVal name As String) As String
        Return fields(name)
    End Function

    Public Function PageMethod(ByVal name As String, ByVal json As String) As String
        Dim body As New StringContent(json, Encoding.UTF8, "application/json")
        Return Keep(client.PostAsync(BaseUrl & PagePath & "/" & name, body).Result)
    End Function

    ' Keeps the answer, and the form's hidden fields and dates from a page or a delta.
    Private Function Keep(ByVal response As HttpResponseMessage) As String
        Html = response.Content.ReadAsStringAsync().Result
        Path = response.RequestMessage.RequestUri.AbsolutePath
        For Each m As Match In Regex.Matches(Html, "<input type=""hidden"" name=""(__\w+)"" id=""\w+"" value=""([^""]*)""|\|hiddenField\|(__\w+)\|([^|]*)\|")
            If m.Groups(1).Success Then fields(m.Groups(1).Value) = m.Groups(2).Value Else fields(m.Groups(3).Value) = m.Groups(4).Value
        Next
        For Each m As Match In Regex.Matches(Html, "name=""(txtFromDate|txtToDate|hdnOutlet)""[^>]*value=""([^""]*)""")
            fields(m.Groups(1).Value) = m.Groups(2).Value
        Next
        Return Html
    End Function

End Class
