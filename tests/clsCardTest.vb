''' <summary>
''' Walks every CardNo value to check that None maps to System and that every other card has a
''' non-empty name and a real set.
''' </summary>
Public Class clsCardTest
  <Fact>
  Public Sub EveryCardButNoneHasNameAndSet()
    For Each v As clsCard.CardNo In [Enum].GetValues(GetType(clsCard.CardNo))
      If v = clsCard.CardNo.None Then
        Assert.Equal(clsCard.CardSets.System, clsCard.Sets(v))
      Else
        Assert.NotEqual(String.Empty, clsCard.Name(v))
        Assert.NotEqual(clsCard.CardSets.System, clsCard.Sets(v))
      End If
    Next
  End Sub
End Class
