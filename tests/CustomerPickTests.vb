''' <summary>
''' Checks the CustomerSearch page method: a lowercase prefix finds just the bill's insurer, keyed
''' by its code, and an unmatched prefix finds nobody.
''' </summary>
Public Class CustomerPickTests
    <Fact>
    Public Sub CustomerSearchAnswersTheCustomersWhoseNameStartsWithTheText()
        Dim bill As New Bill(100)
        Dim user = Browser.SignedIn()
        Dim found = user.CallMethod("CustomerSearch", "prefix", "insurer " + bill.Key.ToLower())
        Assert.Equal("Insurer " + bill.Key, found(bill.CuCode))
        Assert.Single(found)
        Assert.Empty(user.CallMethod("CustomerSearch", "prefix", "Nobody" + bill.Key))
    End Sub
End Class
