''' <summary>
''' Holds a list of named numbers, writes it to the Windows clipboard as one text string and reads
''' such a string back into the list. AddItem and Clear build the list. CopyToClipboard joins each
''' entry as FIELD=value followed by the delimiter. PasteFromClipboard splits clipboard text on that
''' same delimiter and on "=", so a round trip needs the same delimiter on both sides.
''' </summary>
Public Class CClipboardSiExcel

    ''' <summary>
    ''' One entry: AddItem keeps Field in upper case, and Value is the number written after "=" in
    ''' the clipboard text.
    ''' </summary>
    Public Structure _struClipboardInformation
        Dim Field As String
        Dim Value As Double
    End Structure

    Private _strClipboardInformationIdentifier As String
    Private _strClipboardInformationDelimiter As String
    ''' <summary>
    ''' This is Nothing until the first AddItem and again after Clear; otherwise it holds the
    ''' entries in the order they were added.
    ''' </summary>
    Public ClipboardInformation() As _struClipboardInformation

    Public Property ClipboardInformationIdentifier() As String
        Get
            ClipboardInformationIdentifier = _strClipboardInformationIdentifier
        End Get
        Set(ByVal value As String)
            _strClipboardInformationIdentifier = value
        End Set
    End Property

    Public Property ClipboardInformationDelimiter() As String
        Get
            ClipboardInformationDelimiter = _strClipboardInformationDelimiter
        End Get
        Set(ByVal value As String)
            _strClipboardInformationDelimiter = value
        End Set
    End Property

    Public Sub AddItem(ByVal pstrField As String, ByVal pdblValue As Double)

        ' The array grows by one element per call and the new item always lands at UBound; for
        ' example, AddItem("width", 2.5) stores WIDTH with 2.5.
        If IsNothing(ClipboardInformation) Then
            ReDim ClipboardInformation(0)
        Else
            ReDim Preserve ClipboardInformation(UBound(ClipboardInformation) + 1)
        End If
        ClipboardInformation(UBound(ClipboardInformation)).Field = pstrField.ToUpper
        ClipboardInformation(UBound(ClipboardInformation)).Value = pdblValue

    End Sub

    Public Sub Clear()

        ' Setting the array to Nothing lets the IsNothing check in AddItem restart the list at
        ' index 0.
        ClipboardInformation = Nothing

    End Sub

    Public Sub CopyToClipboard()

        Dim nIndex As Integer
        Dim strTemp As String

        strTemp = ""
        ' An empty data object clears the clipboard first, so the read-back loop below does not
        ' compare against older content.
        System.Windows.Forms.Clipboard.SetDataObject(New System.Windows.Forms.DataObject)

        ' Every entry ends with the delimiter, the last one included, and the Double is turned
        ' into text by the current culture; with ";", WIDTH 2.5 and HEIGHT 4 give
        ' "WIDTH=2.5;HEIGHT=4;".
        For nIndex = 0 To UBound(ClipboardInformation)
            strTemp = strTemp & ClipboardInformation(nIndex).Field & _
                    "=" & ClipboardInformation(nIndex).Value & _
                    _strClipboardInformationDelimiter
        Next

        ' Passing True keeps the text on the clipboard after the program exits, and the write is
        ' repeated until reading it back returns exactly the built string.
        While strTemp <> VerifyClipboard()
            System.Windows.Forms.Clipboard.SetDataObject(strTemp, True)
        End While

    End Sub

    Public Sub PasteFromClipboard()

        Dim strArrayValues() As String
        Dim iRow As Integer
        Dim strTemp As String
        Dim dataObj As System.Windows.Forms.IDataObject
        Dim strArrayField() As String
        Dim clsPasted As New CClipboardSiExcel

        strTemp = ""
        dataObj = System.Windows.Forms.Clipboard.GetDataObject
        If dataObj IsNot Nothing AndAlso dataObj.GetDataPresent(System.Windows.Forms.DataFormats.Text) Then
            strTemp = dataObj.GetData(System.Windows.Forms.DataFormats.Text)

            ' Nothing changes unless the identifier occurs somewhere in the clipboard text, and
            ' CopyToClipboard does not write the identifier itself.
            If InStr(strTemp, _strClipboardInformationIdentifier) > 0 Then
                strArrayValues = Split(strTemp, _strClipboardInformationDelimiter)

                ' Pieces without "=" are skipped, such as the empty piece after the final
                ' delimiter.
                For iRow = 0 To UBound(strArrayValues)
                    If InStr(strArrayValues(iRow), "=") > 0 Then
                        strArrayField = Split(strArrayValues(iRow), "=")
                        ' CDbl throws on a value that is not numeric, and the existing items are
                        ' then kept. Only the part between the first and second "=" is read.
                        clsPasted.AddItem(strArrayField(0), CDbl(strArrayField(1)))
                    End If
                Next

                ' Items are collected in a separate instance and swapped in only at the end, so an
                ' exception part way through keeps the old list; if no piece held "=", the list
                ' becomes Nothing.
                ClipboardInformation = clsPasted.ClipboardInformation

            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns the clipboard text, or an empty string when no text format is present.
    ''' </summary>
    Private Function VerifyClipboard() As String

        Dim strTemp As String
        Dim dataObj As System.Windows.Forms.IDataObject

        strTemp = ""
        dataObj = System.Windows.Forms.Clipboard.GetDataObject
        If dataObj IsNot Nothing AndAlso dataObj.GetDataPresent(System.Windows.Forms.DataFormats.Text) Then
            strTemp = dataObj.GetData(System.Windows.Forms.DataFormats.Text)
        End If

        VerifyClipboard = strTemp

    End Function

End Class
