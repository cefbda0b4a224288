''' <summary>The property page as the host calls it.</summary>
Public Class PropertyPageTests

    <Fact>
    Public Sub AppliesOnlyToAGroupElementWithDetailFrameProperties()
        Dim pManager As New LorleDexManager
        Dim pDetailFrame As IGroupElement = New GroupElement
        pManager.AddDetailFrameProperties(pDetailFrame, pManager.MakeDetailFrameProperties())
        Dim pWith As ISet = New SetClass
        pWith.Add(New RectangleElement)
        pWith.Add(pDetailFrame)
        Dim pWithout As ISet = New SetClass
        pWithout.Add(New GroupElement)

        Using page As New DetailFramePropertyPage
            Assert.True(page.Applies(pWith))
            Assert.False(page.Applies(pWithout))
        End Using
    End Sub

End Class
