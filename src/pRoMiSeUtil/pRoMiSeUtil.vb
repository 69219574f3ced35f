Namespace pRoMiSeUtil
    Public Class pRoMiSeUtil
        'The amount in Thai words: baht, then satang, or "ถ้วน" when there are none
        Public Shared Function ConvertMoneyToAlphabet(ByVal money As Decimal) As String
            Dim baht As Decimal = Decimal.Truncate(money)
            ' Satang are the fraction times 100, rounded by Math.Round's default to-even rule;
            ' 1234.5 gives baht 1234 and satang 50.
            Dim satang As Decimal = Math.Round((money - baht) * 100)
            ' ThaiNumber returns an empty string for 0, so zero baht needs its own word.
            Dim resultText As String = If(baht = 0, "ศูนย์", ThaiNumber(baht)) & "บาท"
            If satang = 0 Then Return resultText & "ถ้วน"
            Return resultText & ThaiNumber(satang) & "สตางค์"
        End Function

        Private Shared Function ThaiNumber(ByVal number As Decimal) As String
            Dim digitNames() As String = {"", "หนึ่ง", "สอง", "สาม", "สี่", "ห้า", "หก", "เจ็ด", "แปด", "เก้า"}
            Dim placeNames() As String = {"", "สิบ", "ร้อย", "พัน", "หมื่น", "แสน"}
            Dim resultText As String = ""
            ' Millions recurse on the quotient and leave a remainder below 1000000, so no more
            ' than six digits reach placeNames; 11000000 becomes ThaiNumber(11) followed by the
            ' million word.
            If number >= 1000000 Then
                resultText = ThaiNumber(Decimal.Truncate(number / 1000000)) & "ล้าน"
                number = number Mod 1000000
            End If
            Dim digits As String = number.ToString("0")
            For i As Integer = 0 To digits.Length - 1
                Dim digit As Integer = CInt(digits.Substring(i, 1))
                ' place counts from the right: in 1234 the 1 has place 3.
                Dim place As Integer = digits.Length - 1 - i
                If digit = 0 Then
                ElseIf place = 0 And digit = 1 And number > 1 Then
                    resultText &= "เอ็ด"
                ElseIf place = 1 And digit = 1 Then
                    resultText &= "สิบ"
                ElseIf place = 1 And digit = 2 Then
                    resultText &= "ยี่สิบ"
                Else
                    resultText &= digitNames(digit) & placeNames(place)
                End If
            Next
            Return resultText
        End Function
    End Class
End Namespace
