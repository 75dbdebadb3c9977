' Wraps a native licensing library. Most public methods forward to one external function and
' convert its output into .NET strings, numbers, Booleans or dates. Text comes back through a
' fixed byte buffer that the native call fills and FLXByteArrayToString turns into a trimmed
' string. FLXGetFlexVendorStringFieldValue then parses that licence data into key=value fields.
' The buffer, day-count and demo-flag methods store the native Boolean result without examining
' it, so they return whatever the buffer or variable holds, such as an empty string or 0.
Imports System.Runtime.InteropServices

Public Class CPSecSecurity


    ''' <summary>
    ''' Each Declare returns a one-byte native Boolean, as the I1 marshalling states. ByRef Byte
    ''' parameters receive the first element of a byte array, so the native function writes into
    ''' that array. String arguments go out as ANSI, the default for Declare.
    ''' </summary>
    Private Declare Function PSecGetDllVersionString Lib "PSec.dll" (ByRef strTarget As Byte, ByVal nTargetSizeMax As Integer) As <MarshalAs(UnmanagedType.I1)> Boolean
    Private Declare Function PSecGetFlexVer Lib "PSec.dll" Alias "PSecGetFlexVer" (ByRef pStrOut As Byte, ByVal nStrOutMax As Integer) As <MarshalAs(UnmanagedType.I1)> Boolean
    Private Declare Function PSecGetFlexLicence Lib "PSec.dll" (ByVal strFeature As String, ByVal strFeatureMinVer As String, ByVal strLicenceFileList As String, ByVal bQuietOnError As Boolean) As <MarshalAs(UnmanagedType.I1)> Boolean
    Private Declare Function PSecReleaseFlexLicence Lib "PSec.dll" (ByVal strFeature As String) As <MarshalAs(UnmanagedType.I1)> Boolean
    Private Declare Function PSecHasClaimedFlexLicence Lib "PSec.dll" (ByVal strFeature As String) As <MarshalAs(UnmanagedType.I1)> Boolean
    Private Declare Function PSecGetFlexLicenceeName Lib "PSec.dll" (ByVal strFeature As String, ByRef pStrTarget As Byte, ByVal nStrTargetSizeMax As Integer) As <MarshalAs(UnmanagedType.I1)> Boolean
    Private Declare Function PSecGetFlexLicenceData Lib "PSec.dll" (ByVal strFeature As String, ByRef pStrTarget As Byte, ByVal nStrTargetSizeMax As Integer) As <MarshalAs(UnmanagedType.I1)> Boolean
    Private Declare Function PSecGetFlexLicenceDaysRemaining Lib "PSec.dll" (ByVal strFeature As String, ByRef pnDays As Integer) As <MarshalAs(UnmanagedType.I1)> Boolean
    Private Declare Function PSecIsFlexDemonstrationLicence Lib "PSec.dll" (ByVal strFeature As String, ByRef pnDemoFlag As Integer) As <MarshalAs(UnmanagedType.I1)> Boolean
    Private Declare Function PSecResetFlexLicenceSearchPathList Lib "PSec.dll" () As <MarshalAs(UnmanagedType.I1)> Boolean

    ''' <summary>
    ''' Buffers are declared with this upper bound, which gives 256 bytes (indices 0 to 255), while
    ''' 255 is passed to the native call as the size.
    ''' </summary>
    Private Const FLXSTRSIZEMAX As Integer = 255

    Public Function FLXGetFlexVendorStringFieldValue(ByVal strFeature As String, ByVal strFieldID As String) As String

        Dim nIndex As Integer
        Dim strArrayVendorString() As String
        Dim strArrayKeyValue() As String
        Dim strResult As String = ""

        ' Licence data is read as ";"-separated key=value pairs. Keys compare case-insensitively,
        ' a later match overwrites an earlier one, and only the text between the first and second
        ' "=" is returned. For example, data "A=1;b=2;B=3" with field "b" returns "3"; with no
        ' match the result is an empty string.
        strArrayVendorString = Split(FLXGetFlexLicenceData(strFeature), ";")
        For nIndex = 0 To UBound(strArrayVendorString)
            If InStr(strArrayVendorString(nIndex), "=") > 0 Then
                strArrayKeyValue = Split(strArrayVendorString(nIndex), "=")
                If UCase(strArrayKeyValue(0)) = UCase(strFieldID) Then
                    strResult = strArrayKeyValue(1)
                End If
            End If
        Next

        FLXGetFlexVendorStringFieldValue = strResult

    End Function

    Private Function FLXByteArrayToString(ByVal bytString() As Byte) As String

        Dim nIndex As Integer
        Dim strTemp As String = ""

        ' Zero bytes are dropped wherever they occur, not only at the end. Every other byte
        ' becomes one character through Chr, which uses the system ANSI code page, and Trim then
        ' removes outer spaces.
        For nIndex = LBound(bytString) To UBound(bytString)
            If bytString(nIndex) <> 0 Then
                strTemp = strTemp & Chr(bytString(nIndex))
            End If
        Next

        FLXByteArrayToString = Trim(strTemp)

    End Function

    Public Function FLXGetFlexLicence(ByVal strFeature As String, ByVal strFeatureMinVer As String, ByVal strLicenceFileList As String, ByVal bQuietOnError As Boolean) As Boolean

        FLXGetFlexLicence = PSecGetFlexLicence(strFeature, strFeatureMinVer, strLicenceFileList, bQuietOnError)

    End Function

    Public Function FLXReleaseFlexLicence(ByVal strFeature As String) As Boolean

        FLXReleaseFlexLicence = PSecReleaseFlexLicence(strFeature)

    End Function

    Public Function FLXHasClaimedFlexLicence(ByVal strFeature As String) As Boolean

        FLXHasClaimedFlexLicence = PSecHasClaimedFlexLicence(strFeature)

    End Function

    Public Function FLXGetFlexLicenceeName(ByVal strFeature As String) As String

        Dim bytTemp(FLXSTRSIZEMAX) As Byte
        Dim bleResult As Boolean

        ' Passing bytTemp(0) by reference hands the start of the buffer to the native call. If the
        ' call writes nothing, the zero-filled buffer yields an empty string.
        bleResult = PSecGetFlexLicenceeName(strFeature, bytTemp(0), FLXSTRSIZEMAX)

        FLXGetFlexLicenceeName = FLXByteArrayToString(bytTemp)

    End Function

    Public Function FLXGetFlexLicenceData(ByVal strFeature As String) As String

        Dim bytTemp(FLXSTRSIZEMAX) As Byte
        Dim bleResult As Boolean

        bleResult = PSecGetFlexLicenceData(strFeature, bytTemp(0), FLXSTRSIZEMAX)

        FLXGetFlexLicenceData = FLXByteArrayToString(bytTemp)

    End Function

    Public Function FLXGetFlexLicenceDaysRemaining(ByVal strFeature As String) As Integer

        Dim nRemaining As Integer = 0
        Dim bleResult As Boolean

        ' If the native call does not write the count, the initial 0 is returned.
        bleResult = PSecGetFlexLicenceDaysRemaining(strFeature, nRemaining)
        FLXGetFlexLicenceDaysRemaining = nRemaining

    End Function

    Public Function FLXGetFlexLicenceEndDate(ByVal strFeature As String) As Date

        Dim nRemaining As Integer = 0
        Dim bleResult As Boolean

        bleResult = PSecGetFlexLicenceDaysRemaining(strFeature, nRemaining)
        ' Adds the remaining days to the current date and time, so the time of day is kept; with
        ' 30 days left at 14:00 today, the result is 14:00 thirty days from now.
        FLXGetFlexLicenceEndDate = DateAdd("d", CSng(nRemaining), Now)

    End Function

    Public Function FLXIsFlexDemonstrationLicence(ByVal strFeature As String) As Boolean

        Dim nIsDemo As Integer = 0
        Dim bleResult As Boolean

        FLXIsFlexDemonstrationLicence = False

        bleResult = PSecIsFlexDemonstrationLicence(strFeature, nIsDemo)

        ' Only a flag of exactly 1 counts as a demonstration licence; 0, any other value or an
        ' unwritten flag gives False.
        If nIsDemo = 1 Then
            FLXIsFlexDemonstrationLicence = True
        Else
            FLXIsFlexDemonstrationLicence = False

        End If

    End Function

    Public Function FLXResetFlexLicenceSearchPathList() As Boolean

        FLXResetFlexLicenceSearchPathList = PSecResetFlexLicenceSearchPathList()

    End Function

    Public Function FLXGetDLLVersionString() As String

        Dim bytVersionString(FLXSTRSIZEMAX) As Byte
        Dim bleResult As Boolean

        ' This uses the same buffer pattern as the licence text methods, so zero bytes are
        ' stripped and outer spaces trimmed.
        bleResult = PSecGetDllVersionString(bytVersionString(0), FLXSTRSIZEMAX)
        FLXGetDLLVersionString = FLXByteArrayToString(bytVersionString)

    End Function

    Public Function FLXGetFlexVer() As String

        Dim bytVersionString(FLXSTRSIZEMAX) As Byte
        Dim bleResult As Boolean

        bleResult = PSecGetFlexVer(bytVersionString(0), FLXSTRSIZEMAX)
        FLXGetFlexVer = FLXByteArrayToString(bytVersionString)

    End Function

End Class
