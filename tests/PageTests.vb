Imports System.Diagnostics
Imports System.IO
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Xunit

' Starts the site with the README's start script, waits until the page answers, and stops it after the tests.
Public Class Host
    Implements IDisposable

    ''' <summary>
    ''' Climbs four directories from the test binary folder to the folder holding start.sh and src,
    ''' which the start script and the page-copy test both use.
    ''' </summary>
    Public Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "..", "..", "..", ".."))
    ''' <summary>
    ''' Relative page names such as "DraleDor.aspx" resolve against this address; PageTests takes
    ''' this same client through the fixture.
    ''' </summary>
    Public ReadOnly Client As New HttpClient With {.BaseAddress = New Uri("http://127.0.0.1:8080/")}
    Private ReadOnly Server As Process

    Public Sub New()
        ' The process handle is kept so Dispose can stop the server and anything the script
        ' started.
        Server = Process.Start(New ProcessStartInfo("bash", Path.Combine(Root, "start.sh")))
        ' 120 tries at 500 ms apiece give the server about a minute to come up.
        For i = 1 To 120
            Try
                ' Blocking on Result wraps a refused connection in AggregateException; catching it
                ' keeps the loop polling while the server is still starting, and a non-success
                ' status also just waits another round.
                If Client.GetAsync("DraleDor.aspx").Result.IsSuccessStatusCode Then Return
            Catch ex As AggregateException
            End Try
            Thread.Sleep(500)
        Next
        ' Reached only when no attempt succeeded; a throw here fails the fixture, so no test runs.
        Throw New TimeoutException("The page did not answer at http://127.0.0.1:8080/DraleDor.aspx")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Passing True kills the whole process tree, so whatever start.sh launched stops with
        ' bash.
        Server.Kill(True)
    End Sub
End Class

Public Class PageTests
    Implements IClassFixture(Of Host)

    Private ReadOnly Client As HttpClient

    Public Sub New(host As Host)
        Client = host.Client
    End Sub

    Private Function GetPage(name As String) As String
        Return Client.GetStringAsync(name).Result
    End Function

    ' Posts the form back as a browser does when Calculate is pressed, with the hidden fields of a fresh GET.
    Private Function Calculate(fields As String) As String
        Dim form As New List(Of KeyValuePair(Of String, String))
        ' Takes the name and value of each hidden input from a fresh GET, so the post-back carries
        ' current page state. The attributes must appear in the order type, name, id, value.
        For Each m As Match In Regex.Matches(GetPage("DraleDor.aspx"), "type=""hidden"" name=""(\w+)"" id=""\w+"" value=""([^""]*)""")
            form.Add(New KeyValuePair(Of String, String)(m.Groups(1).Value, m.Groups(2).Value))
        Next
        ' Adds the button's own name and value, so the server sees Calculate pressed.
        form.Add(New KeyValuePair(Of String, String)("Calculate", "Calculate"))
        For Each pair In fields.Split("&"c)
            ' Values go in as typed; FormUrlEncodedContent encodes them, so "$52,000" reaches the
            ' server with its dollar sign and comma.
            form.Add(New KeyValuePair(Of String, String)(pair.Split("="c)(0), pair.Split("="c)(1)))
        Next
        Return Client.PostAsync("DraleDor.aspx", New FormUrlEncodedContent(form)).Result.Content.ReadAsStringAsync().Result
    End Function

    <Fact>
    Public Sub OpenShowsTheFormAndTheAdBlock()
        Dim page = GetPage("DraleDor.aspx")
        For Each id In "Rent Gas Car CarIns Phone Cable RentElec CCards Food Personal RentHeat Misc HouseHeat HomeIns HouseElec HomePrice DownPayment InterestRate Terms PropertyTax AssFees Salary Ded_FedTax LocalTax Ded_Medicare Ded_Social Ded_Health Ded_401K".Split(" "c)
            Assert.Contains("<input type=""text"" name=""" & id & """", page)
        Next
        ' 26 is the value posted as Paid in the calculations below.
        Assert.Contains("<option value=""26"">", page)
        Assert.Contains("name=""Calculate"" value=""Calculate""", page)
        ' The ads div must hold a script, a show_ads.js reference and, just before it closes, the
        ' link paragraph.
        Assert.Matches("<div id=""ads""[^>]*><script type=""text/javascript"">[\s\S]*show_ads\.js[\s\S]*www\.BudgetCalc\.example</a></p></div>", page)
    End Sub

    <Fact>
    Public Sub CalculateShowsOwningAndRenting()
        Dim owe = Calculate("Salary=52000&Paid=26&Ded_FedTax=150&Food=300&Rent=1000&HomePrice=200000&InterestRate=6&Terms=30&PropertyTax=2400")
        ' Pay check 52000 / 26 = 2000 less 150 withheld = 1850; mortgage on 200000 at 6% for 30
        ' years is 1199.10, plus 2400 / 12 = 200 tax, gives 1399.10, and adding 300 food gives
        ' 1699.10.
        Assert.Contains("<span id=""Results"">Pay Check: $1,850.00<BR/>Total Expenses: $1,699.10 ($1,399.10 mortgage/tax)<BR/>You will owe IRS ($1,090.46)<BR/>Savings per month (before taxes): $2,309.23", owe)
        Assert.Contains("<strong>$2,218.36</strong>", owe)
        ' The renting column swaps the mortgage and tax for the 1000 rent, so expenses are 1000 +
        ' 300 = 1300.
        Assert.Contains("<span id=""ResultsRent"">Pay Check: $1,850.00<BR/>Total Expenses : $1,300.00<BR/>You will owe IRS ($4,186.25)<BR/>Savings per month (before taxes): $2,708.33", owe)
        Assert.Contains("<strong>$2,359.48</strong>", owe)

        ' Withholding above the computed tax turns both columns into a refund.
        Dim refund = Calculate("Salary=52000&Paid=26&Ded_FedTax=400&HomePrice=200000&InterestRate=6&Terms=30&PropertyTax=2400")
        ' 2000 - 400 withheld = 1600 per pay check.
        Assert.Contains("Pay Check: $1,600.00<BR/>Total Expenses: $1,399.10 ($1,399.10 mortgage/tax)<BR/>Your Tax Refund will be $5,409.54", refund)
        Assert.Contains("Total Expenses : $0.00<BR/>Your Tax Refund will be $2,313.75", refund)

        ' No loan and a taxable value under 7825: no mortgage, and the lowest bracket's 10 percent.
        Dim low = Calculate("Salary=10000&Paid=12&Ded_FedTax=50&Rent=500")
        Assert.Contains("Total Expenses: $0.00 ($0.00 mortgage/tax)<BR/>You will owe IRS ($60.00)", low)
        Assert.Contains("Total Expenses : $500.00<BR/>Your Tax Refund will be $135.00", low)

        ' Amounts typed with dollar signs and thousands separators, and a loan with no rate.
        Dim typed = Calculate("Salary=$52,000&Paid=26&Ded_FedTax=150&Rent=$1,000&HomePrice=200,000&Terms=30&PropertyTax=2,400")
        ' With no rate the 200000 loan is spread evenly over 360 months, 555.56, plus 200 tax =
        ' 755.56.
        Assert.Contains("Pay Check: $1,850.00<BR/>Total Expenses: $755.56 ($755.56 mortgage/tax)<BR/>You will owe IRS ($4,073.75)", typed)
        Assert.Contains("Total Expenses : $1,000.00<BR/>You will owe IRS ($4,186.25)", typed)
    End Sub

    <Theory>
    <InlineData("")>
    <InlineData("<span id=""ads"" runat=""server""></span>")>
    Public Sub PageWithoutTheAdsDivIsRefused(replacement As String)
        Dim markup = File.ReadAllText(Path.Combine(Host.Root, "src", "DraleDor.aspx"))
        ' The file name carries the replacement's length, so each case writes its own copy.
        Dim copy = Path.Combine(Host.Root, "src", "Guard" & replacement.Length & ".aspx")
        File.WriteAllText(copy, markup.Replace("<div id=""ads"" runat=""server""></div>", replacement))
        Try
            ' The whole response must be the refusal text alone, with none of the form.
            Assert.Equal("ADS TAG HAS BEEN MODIFIED/REMOVED. CALCULATOR WILL NOT FUNCTION WITHOUT THIS TAG!", GetPage(Path.GetFileName(copy)))
        Finally
            ' Deleting in Finally keeps the extra page out of src even when the assertion fails.
            File.Delete(copy)
        End Try
    End Sub
End Class
