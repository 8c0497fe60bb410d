Imports GTA

Public Class LabelTests
    <Fact>
    Public Sub GetGXTString_AnswersFromTheGameLabels_ElseTheLabelAsGivenOrUpperCased()
        ' The lower-case lookup also finds the registered label, so matching ignores case.
        World.Labels("DEV_LABEL") = "Developer label"
        Assert.Equal("Developer label", DeveloperHelper.GetGXTString("DEV_LABEL"))
        Assert.Equal("Developer label", DeveloperHelper.GetGXTString("dev_label"))
        ' A missing label comes back as given when the flag is True, and upper-cased when it is
        ' False.
        Assert.Equal("no_label", DeveloperHelper.GetGXTString("no_label", True))
        Assert.Equal("NO_LABEL", DeveloperHelper.GetGXTString("no_label", False))
    End Sub
End Class
