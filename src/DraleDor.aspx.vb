Option Explicit On

Imports System.Web
Imports System.Web.UI.HtmlControls

Public Class _DraleDor
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    '''<summary>
    '''Rent control.
    '''</summary>
    Protected WithEvents Rent As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Gas control.
    '''</summary>
    Protected WithEvents Gas As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Car control.
    '''</summary>
    Protected WithEvents Car As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CarIns control.
    '''</summary>
    Protected WithEvents CarIns As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Phone control.
    '''</summary>
    Protected WithEvents Phone As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Cable control.
    '''</summary>
    Protected WithEvents Cable As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RentElec control.
    '''</summary>
    Protected WithEvents RentElec As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''CCards control.
    '''</summary>
    Protected WithEvents CCards As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Food control.
    '''</summary>
    Protected WithEvents Food As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Personal control.
    '''</summary>
    Protected WithEvents Personal As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''RentHeat control.
    '''</summary>
    Protected WithEvents RentHeat As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Misc control.
    '''</summary>
    Protected WithEvents Misc As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''HouseHeat control.
    '''</summary>
    Protected WithEvents HouseHeat As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''HomeIns control.
    '''</summary>
    Protected WithEvents HomeIns As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''HouseElec control.
    '''</summary>
    Protected WithEvents HouseElec As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''HomePrice control.
    '''</summary>
    Protected WithEvents HomePrice As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''DownPayment control.
    '''</summary>
    Protected WithEvents DownPayment As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''InterestRate control.
    '''</summary>
    Protected WithEvents InterestRate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Terms control.
    '''</summary>
    Protected WithEvents Terms As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''PropertyTax control.
    '''</summary>
    Protected WithEvents PropertyTax As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''AssFees control.
    '''</summary>
    Protected WithEvents AssFees As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Salary control.
    '''</summary>
    Protected WithEvents Salary As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Paid control.
    '''</summary>
    Protected WithEvents Paid As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Ded_FedTax control.
    '''</summary>
    Protected WithEvents Ded_FedTax As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''LocalTax control.
    '''</summary>
    Protected WithEvents LocalTax As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Ded_Medicare control.
    '''</summary>
    Protected WithEvents Ded_Medicare As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Ded_Social control.
    '''</summary>
    Protected WithEvents Ded_Social As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Ded_Health control.
    '''</summary>
    Protected WithEvents Ded_Health As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Ded_401K control.
    '''</summary>
    Protected WithEvents Ded_401K As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Calculate control.
    '''</summary>
    Protected WithEvents Calculate As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ads control.
    '''</summary>
    Protected WithEvents ads As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Results control.
    '''</summary>
    Protected WithEvents Results As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ResultsRent control.
    '''</summary>
    Protected WithEvents ResultsRent As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''form1 control.
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Profile property.
    '''</summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    Protected ReadOnly Property ApplicationInstance() As Global.System.Web.HttpApplication
        Get
            Return Me.Context.ApplicationInstance
        End Get
    End Property


    Protected Sub Calculate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Calculate.Click
        ' The selected value is taken as checks per year and converted implicitly. A value that is
        ' not numeric throws here.
        Dim PayPeriod As Integer = Paid.SelectedValue


        '===========================================
        '======= expenses by the month ========
        Dim RentPayments As Double = ValAmount(Rent.Text)
        ' ValAmount drops dollar signs and thousands separators before Val reads the number, so
        ' "$1,200" counts as 1200 and a blank box counts as 0.
        Dim CarPayments As Double = ValAmount(Car.Text)
        Dim GasPayments As Double = ValAmount(Gas.Text)
        Dim CarInsPayments As Double = ValAmount(CarIns.Text)
        Dim CablePayments As Double = ValAmount(Cable.Text)
        Dim RentElecPayments As Double = ValAmount(RentElec.Text)
        Dim CCardsPayments As Double = ValAmount(CCards.Text)
        Dim FoodPayments As Double = ValAmount(Food.Text)
        Dim PersonalPayments As Double = ValAmount(Personal.Text)
        Dim RentHeatPayments As Double = ValAmount(RentHeat.Text)
        Dim MiscPayments As Double = ValAmount(Misc.Text)
        Dim PhonePayments As Double = ValAmount(Phone.Text)
        Dim HouseElecPayments As Double = ValAmount(HouseElec.Text)
        Dim HouseHeatPayments As Double = ValAmount(HouseHeat.Text)
        Dim HomeInsPayments As Double = ValAmount(HomeIns.Text)
        Dim AssFeesPayments As Double = ValAmount(AssFees.Text)
        '===========================================


        '===========================================
        '======= total up the expenses by the month ==
        Dim TotalCostRandV As Double = GasPayments + PhonePayments + CarPayments + CarInsPayments + CablePayments + CCardsPayments + FoodPayments + PersonalPayments + MiscPayments
        Dim TotalCostRent As Double = TotalCostRandV + RentPayments + RentElecPayments + RentHeatPayments
        Dim TotalCostOwn As Double = TotalCostRandV + AssFeesPayments + HouseElecPayments + HouseHeatPayments + HomeInsPayments
        '===========================================

        '===========================================
        '================ Deductions from pay ======
        Dim YearlySalary As Double = ValAmount(Salary.Text)

        'calculate some deductions you pay by the peroid
        Dim FedTax As Double = ValAmount(Ded_FedTax.Text)
        Dim Medicare As Double = ValAmount(Ded_Medicare.Text)
        Dim FourOK As Double = ValAmount(Ded_401K.Text)
        Dim Social As Double = ValAmount(Ded_Social.Text)
        Dim Health As Double = ValAmount(Ded_Health.Text)
        Dim LocalTaxAmt As Double = ValAmount(LocalTax.Text)

        Dim TotalDeductions As Double = FedTax + Medicare + FourOK + Social + Health + LocalTaxAmt
        ' Format returns a string that is converted back, so the paycheck is rounded to cents. For
        ' example, 52000 over 26 checks gives 2000 before deductions.
        Dim Paycheck As Double = Format((YearlySalary / PayPeriod - TotalDeductions), "0.00")
        '===========================================

        '===========================================
        '========== figure out mortgage payments - own =====
        Dim PropertyTaxAmt As Double = ValAmount(PropertyTax.Text)
        Dim Loan As Double = ValAmount(HomePrice.Text)
        Dim TermMonths As Double = (Val(Terms.Text)) * 12

        Dim DownPaymentAmt As Double = ValAmount(DownPayment.Text)
        Dim TotalLoan As Double = Loan - DownPaymentAmt

        '= call own payment ====
        'Calculate Monthly Payment
        Dim MonthlyRate As Double = (Val(InterestRate.Text) / 100) / 12
        ' Standard amortization payment P·r(1+r)^n / ((1+r)^n − 1). For example, 200000 at 6% over
        ' 30 years gives r = 0.005 and n = 360, so about 1199.10 a month. A rate or term of 0
        ' makes the denominator zero, so that case is worked out after the balance below.
        Dim fl_PayPerPeriod As Double = Format(((TotalLoan * (MonthlyRate * (1 + MonthlyRate) ^ TermMonths)) / ((1 + MonthlyRate) ^ TermMonths - 1)), "0.00")

        ' By the amortization balance formula, this is the loan balance left after the first 12
        ' payments, not an interest figure.
        Dim BalanceAfterYear As Double = ((TotalLoan * ((1 + MonthlyRate) ^ TermMonths - (1 + MonthlyRate) ^ 12)) / ((1 + MonthlyRate) ^ TermMonths - 1))
        ' With no rate the loan is repaid in equal parts and bears no interest; with no term there
        ' is no payment.
        If MonthlyRate = 0 Or TermMonths = 0 Then
            fl_PayPerPeriod = 0
            If TermMonths > 0 Then fl_PayPerPeriod = Format((TotalLoan / TermMonths), "0.00")
            BalanceAfterYear = (TotalLoan - (fl_PayPerPeriod * 12))
        End If

        ' Twelve payments minus the principal repaid in year one (loan minus the balance left),
        ' which gives the first year's interest.
        Dim TotalInterest As Double = ((fl_PayPerPeriod * 12) - (TotalLoan - BalanceAfterYear))

        ' PropertyTax is taken as a yearly amount, so one twelfth is added to the monthly loan
        ' payment.
        Dim PayPeriodTot As Double = Format((fl_PayPerPeriod + (PropertyTaxAmt / 12)), "0.00")

        '========================================
        '=== tax savings on $$$$ on a married filing jointly with 2 dependents - Own ===
        Dim FedTaxWithheld As Double = (FedTax * PayPeriod)
        ' Yearly deductions for the owner: first-year interest, yearly property tax, per-check
        ' local tax, health and 401K multiplied by checks per year, plus a fixed 3400.
        Dim TotalDeduct As Double = (TotalInterest + PropertyTaxAmt + (LocalTaxAmt * PayPeriod) + (Health * PayPeriod) + (FourOK * PayPeriod) + 3400)

        Dim TValue As Double = (YearlySalary - TotalDeduct) ' Taxible Value

        Dim FedTaxDue As Double
        ' Cases are checked in order and their bounds overlap, so a value on a boundary such as
        ' 31850 takes the lower bracket. Negative values match no Case and leave this at 0.
        Select Case TValue
            Case 0 To 7825
                FedTaxDue = ((TValue / 100) * 10)
            Case 7825 To 31850
                ' Each base equals the previous bracket's result at its top: 782.5 + (31850 −
                ' 7825) × 0.15 = 4386.25, which is the next base.
                FedTaxDue = 782.5 + (((TValue - 7825) / 100) * 15)
            Case 31850 To 77100
                FedTaxDue = 4386.25 + (((TValue - 31850) / 100) * 25)
            Case 77100 To 160850
                FedTaxDue = 15698.75 + (((TValue - 77100) / 100) * 28)
            Case 160850 To 349700
                FedTaxDue = 39148.75 + (((TValue - 160850) / 100) * 33)
            Case 349700 To 9999999999999999
                FedTaxDue = 101469.25 + (((TValue - 349700) / 100) * 35)
        End Select

        ' Withheld minus computed tax. A positive value is shown as a refund, and zero or below is
        ' shown as owed.
        Dim TaxSave As Double = Format((FedTaxWithheld - FedTaxDue), "0.00")

        Dim BackText As String
        If TaxSave > 0 Then
            BackText = "Your Tax Refund will be "
        Else
            BackText = "You will owe IRS "
        End If
        '########################################################
        '=== tax savings on $$$$ Rent - NO Mortgage, NO Property Tax, NO Insurance, NO Tax Benefits - All Tax ===
        Dim TotalDeductRent As Double = ((LocalTaxAmt * PayPeriod) + (Health * PayPeriod) + (FourOK * PayPeriod) + 5350)
        Dim TRent As Double = (YearlySalary - TotalDeductRent) ' Taxible Value

        Dim FedTaxRentDue As Double
        ' Same bracket table as the owner case above. Both tables must be changed together or the
        ' two columns stop being comparable.
        Select Case TRent
            Case 0 To 7825
                FedTaxRentDue = ((TRent / 100) * 10)
            Case 7825 To 31850
                FedTaxRentDue = 782.5 + (((TRent - 7825) / 100) * 15)
            Case 31850 To 77100
                FedTaxRentDue = 4386.25 + (((TRent - 31850) / 100) * 25)
            Case 77100 To 160850
                FedTaxRentDue = 15698.75 + (((TRent - 77100) / 100) * 28)
            Case 160850 To 349700
                FedTaxRentDue = 39148.75 + (((TRent - 160850) / 100) * 33)
            Case 349700 To 9999999999999999
                FedTaxRentDue = 101469.25 + (((TRent - 349700) / 100) * 35)
        End Select

        Dim RentSave As Double = Format((FedTaxWithheld - FedTaxRentDue), "0.00")

        Dim BackTextRent As String
        If RentSave > 0 Then
            BackTextRent = "Your Tax Refund will be "
        Else
            BackTextRent = "You will owe IRS "
        End If

        ' Label text is written out without encoding, so the embedded <BR/> and <hr /> tags render
        ' as markup.
        Results.Text = "Pay Check: " & Format$(Paycheck, "c") & "<BR/>" & _
        "Total Expenses: " & Format$((TotalCostOwn + PayPeriodTot), "c") & " (" & Format$((PayPeriodTot), "c") & " mortgage/tax)<BR/>" & _
        BackText & Format$(TaxSave, "c") & "<BR/>"
        ' Monthly take-home is paycheck × checks per year / 12. For example, 1500 × 26 / 12 =
        ' 3250.
        Results.Text = (Results.Text & "Savings per month (before taxes): " & Format$(((Paycheck * PayPeriod / 12) - (TotalCostOwn + PayPeriodTot)), "c") & "<BR/>")
        ' Spreads the yearly refund, or the amount owed, evenly over 12 months.
        Results.Text = (Results.Text & "<hr /> Savings per month  (after taxes): <span style=""font-size: 16px""><strong>" & Format$(((Paycheck * PayPeriod / 12) - (TotalCostOwn + PayPeriodTot) + (TaxSave / 12)), "c") & "</strong></span>")

        ResultsRent.Text = "Pay Check: " & Format$(Paycheck, "c") & "<BR/>" & _
        "Total Expenses : " & Format$(TotalCostRent, "c") & "<BR/>"
        ResultsRent.Text = (ResultsRent.Text & BackTextRent & Format$(RentSave, "c") & "<BR/>" & "Savings per month (before taxes): " & Format$(((Paycheck * PayPeriod / 12) - (TotalCostRent + 0)), "c") & "<BR/>")
        ResultsRent.Text = (ResultsRent.Text & "<hr /> Savings per month  (after taxes): <span style=""font-size: 16px""><strong>" & Format$(((Paycheck * PayPeriod / 12) - (TotalCostRent + 0) + (RentSave / 12)), "c") & "</strong></span>")

    End Sub

    ' Val stops at a dollar sign or a thousands separator, so both are dropped from an amount first.
    Private Shared Function ValAmount(ByVal Amount As String) As Double
        Return Val(Amount.Replace("$", "").Replace(",", ""))
    End Function

    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreRender

        Dim ad As Object = "<script type=""text/javascript""><!--" & ControlChars.NewLine
        ad += ("google_ad_client = ""pub-XXXXXXXXXXXXXXXX"";" & ControlChars.NewLine)
        ad += ("//728x90, created 1/12/08" & ControlChars.NewLine)
        ad += ("google_ad_slot = ""XXXXXXXXXX"";" & ControlChars.NewLine)
        ad += ("google_ad_width = 728;" & ControlChars.NewLine)
        ad += ("google_ad_height = 90;" & ControlChars.NewLine)
        ad += ("//--></script>" & ControlChars.NewLine)
        ad += ("<script type=""text/javascript""" & ControlChars.NewLine)
        ad += ("src=""http://pagead2.googlesyndication.com/pagead/show_ads.js"">" & ControlChars.NewLine)
        ad += ("</script><BR/>" & ControlChars.NewLine)
        ad += ("<a href=""http://www.budgetcalc.example"">This free online mortage, tax &amp; savings calculator is created by www.BudgetCalc.example</a>. If you would like to add this calculator to your site , it is a free download from <a href=""http://www.budgetcalc.example"">www.BudgetCalc.example</a></p>")


        ' FindControl looks only in the page's own naming container, so a div moved inside another
        ' naming container is not found.
        Dim control As Object = FindControl("ads")

        If control Is Nothing Then
            'If ads tag is missing or has been hidden, don't proceed with rendering...
            Me.Page.Controls.Clear()
            Response.Write("ADS TAG HAS BEEN MODIFIED/REMOVED. CALCULATOR WILL NOT FUNCTION WITHOUT THIS TAG!")
            Exit Sub
        ElseIf control IsNot Nothing Then

            'if the tag has been found and has been removed check its name, if its anything other than ads tag has been modified..
            If Not control.TagName.ToString.ToLower = "div" Then
                Me.Page.Controls.Clear()
                Response.Write("ADS TAG HAS BEEN MODIFIED/REMOVED. CALCULATOR WILL NOT FUNCTION WITHOUT THIS TAG!")
                Exit Sub
            Else
                ' Forces the block visible even if the markup hid it.
                ads.Visible = True
                ads.Style.Add("MARGIN-LEFT", "30px")
                ads.Style.Add("WIDTH", "728px")
                ads.Style.Add("HEIGHT", "120px")
                ads.Style.Add("font-size", "11px")

                ' Replaces whatever the div held with the ad markup on every request.
                control.InnerHtml = ad
            End If
        End If

    End Sub

End Class
