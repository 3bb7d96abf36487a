' Stand-ins for the suite's common classes cls共通: the closing-month and fiscal-year date ranges
' (mCls日付管理), rounding half away from zero (mcls4Out5in) and the password screen (mFrmPassWord).
Namespace cls共通

    ''' <summary>
    ''' Date ranges as yyyyMMdd numbers. A closing month ends on the closing day 締日 (0, or past the
    ''' month's last day, means the last day) and starts the day after the previous one ends; the
    ''' fiscal year starts with the closing month of the first month 期首.
    ''' </summary>
    Public Class mCls日付管理
        Public mintStartDate As Integer
        Public mintEndDate As Integer
        Public mint期首 As Integer
        Public mint締日 As Integer
        Public mint週開始 As Integer
        Public mintStart月日付 As Integer
        Public mintEnd月日付 As Integer
        Public mintStart年日付 As Integer

        ''' <summary>The closing month holding mintStartDate starts, the one holding mintEndDate ends the range.</summary>
        Public Function Fnc日付範囲取得() As Boolean
            mintStart月日付 = fncNumber(fnc月初(fnc締月(fncDate(mintStartDate))))
            mintEnd月日付 = fncNumber(fnc締月(fncDate(mintEndDate)))
            Return True
        End Function

        ''' <summary>mintStart年日付: the first day of the fiscal year holding mintStartDate.</summary>
        Public Function Fnc年月範囲取得() As Boolean
            Dim dtm締 As Date = fnc締月(fncDate(mintStartDate))
            Dim intYear As Integer = If(dtm締.Month >= mint期首, dtm締.Year, dtm締.Year - 1)
            mintStart年日付 = fncNumber(fnc月初(fnc締日(intYear, mint期首)))
            Return True
        End Function

        ''' <summary>The closing date of the closing month that holds dtm.</summary>
        Private Function fnc締月(ByVal dtm As Date) As Date
            Dim dtm締 As Date = fnc締日(dtm.Year, dtm.Month)
            If dtm > dtm締 Then dtm締 = fnc締日(dtm.AddMonths(1).Year, dtm.AddMonths(1).Month)
            Return dtm締
        End Function

        ''' <summary>The first day of the closing month that ends on dtm締.</summary>
        Private Function fnc月初(ByVal dtm締 As Date) As Date
            Dim dtmPrev As Date = dtm締.AddMonths(-1)
            Return fnc締日(dtmPrev.Year, dtmPrev.Month).AddDays(1)
        End Function

        Private Function fnc締日(ByVal intYear As Integer, ByVal intMonth As Integer) As Date
            Dim intLast As Integer = Date.DaysInMonth(intYear, intMonth)
            Return New Date(intYear, intMonth, If(mint締日 <= 0 OrElse mint締日 > intLast, intLast, mint締日))
        End Function

        Private Shared Function fncDate(ByVal intYMD As Integer) As Date
            Return New Date(intYMD \ 10000, intYMD \ 100 Mod 100, intYMD Mod 100)
        End Function

        Private Shared Function fncNumber(ByVal dtm As Date) As Integer
            Return dtm.Year * 10000 + dtm.Month * 100 + dtm.Day
        End Function
    End Class

    ''' <summary>四捨五入: mdecInData rounded half away from zero to mintInKETA decimal places (type 1).</summary>
    Public Class mcls4Out5in
        Public mdecInData As Decimal
        Public mintInType As Integer
        Public mintInKETA As Integer
        Public mdecOutData As Decimal

        Public Sub sub4Out5In()
            mdecOutData = Math.Round(mdecInData, mintInKETA, MidpointRounding.AwayFromZero)
        End Sub
    End Class

    ''' <summary>The suite's password screen; this program only creates it.</summary>
    Public Class mFrmPassWord
        Inherits Form
    End Class

End Namespace
