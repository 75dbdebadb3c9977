''' <summary>
''' Checks that CClipboardSiExcel pastes only clipboard text carrying its identifier, replacing
''' earlier items and upper-casing field names, and copies each item as FIELD=value followed by the
''' delimiter.
''' </summary>
Public Class ClipboardTests

    <Fact>
    Public Sub PasteReplacesItemsOnlyWhenTheIdentifierIsPresentAndUpperCasesFields()
        Dim clip As New CClipboardSiExcel With {.ClipboardInformationIdentifier = "SETUP", .ClipboardInformationDelimiter = "|"}
        clip.AddItem("kept", 1)

        Clipboard.SetDataObject("OTHER|H1=5|", True)
        clip.PasteFromClipboard()
        ' With another identifier, the pre-added item survives, already upper-cased.
        Assert.Equal({"KEPT"}, clip.ClipboardInformation.Select(Function(i) i.Field))

        Clipboard.SetDataObject("SETUP|h1=5|W1=8|", True)
        clip.PasteFromClipboard()
        ' Lower-case h1 comes back as H1, and KEPT is gone.
        Assert.Equal({"H1", "W1"}, clip.ClipboardInformation.Select(Function(i) i.Field))
        Assert.Equal({5.0, 8.0}, clip.ClipboardInformation.Select(Function(i) i.Value))
    End Sub

    <Fact>
    Public Sub CopyWritesEveryItemFollowedByTheDelimiter()
        Dim clip As New CClipboardSiExcel With {.ClipboardInformationDelimiter = "|"}
        clip.AddItem("a", 1)
        clip.AddItem("B", 2)

        clip.CopyToClipboard()

        Assert.Equal("A=1|B=2|", Clipboard.GetText())
    End Sub

End Class
