' Offers shared helpers: case-insensitive duplicate checks over an ArrayList, XML attribute
' reading, XML escaping and a configurable extension list. Every method catches its exception,
' logs it through LogEx and returns its starting value from Finally, so a failure shows up as
' False or an empty string and is never thrown. The property-based duplicate check relies on
' IsPropertyMatched, calling it late-bound on each list element.
Imports System.Reflection

Public Class DJT2Base

    ''' <summary>
    ''' Comma-separated, upper-case extensions, each with its leading dot; the setter stores any
    ''' string unchanged.
    ''' </summary>
    Private msFileExt As String = ".M3U,.MP3,.WMA,.WAV,.CDA,.ASF,.OGG,.AAC,.AVI,.MPG,.MPEG,.WMV,.MOV,.DIVX,.M4V"

    Public Property FileExtentions() As String
        Get
            Return msFileExt
        End Get
        Set(ByVal sExtentions As String)
            msFileExt = sExtentions
        End Set
    End Property

    ''' <summary>
    ''' Compares each element's ToString with sValue, ignoring case, and stops at the first match; a
    ''' null element or null sValue throws, is logged, and gives False.
    ''' </summary>
    Public Function CheckForDupilcates(ByVal sValue As String, _
        ByVal aryArray As ArrayList) As Boolean

        Dim bExist As Boolean = False
        Dim iSelected As Integer
        Try
            For iSelected = 0 To aryArray.Count - 1
                If aryArray(iSelected).ToString.ToUpper = sValue.ToUpper Then
                    bExist = True
                    Exit For
                End If
            Next
        Catch excEx As Exception
            LogEx.LogException(excEx)
        Finally
            CheckForDupilcates = bExist
        End Try
    End Function
    ''' <summary>
    ''' objObject only supplies a type: each element is passed through Convert.ChangeType to that
    ''' type, then asked whether its sFieldName property equals sValue. If an element cannot be
    ''' converted, the scan ends with a logged False.
    ''' </summary>
    Public Function CheckForDupilcates(ByVal sValue As String, _
    ByVal aryArray As ArrayList, _
    ByVal sFieldName As String, _
    ByVal objObject As Object) As Boolean

        Dim bExist As Boolean = False
        Dim iSelected As Integer
        Dim CvtType As Type
        Try
            iSelected = 0
            CvtType = objObject.GetType
            For iSelected = 0 To aryArray.Count - 1
                objObject = Convert.ChangeType(aryArray(iSelected), CvtType)

                If objObject.IsPropertyMatched(sFieldName, sValue) = True Then
                    bExist = True
                    Exit For
                End If
            Next
            objObject = Nothing
            CvtType = Nothing
        Catch excEx As Exception
            LogEx.LogException(excEx)
        Finally
            CheckForDupilcates = bExist
        End Try
    End Function

    ''' <summary>
    ''' Returns an empty string when the attribute is absent; nodCheck being Nothing throws, is
    ''' logged, and also gives an empty string.
    ''' </summary>
    Public Function GetAttribute(ByVal sName As String, ByVal nodCheck As System.Xml.XmlNode) As String
        Dim sValue As String = ""
        Try

            Dim atrNode As System.Xml.XmlAttribute = nodCheck.Attributes(sName)
            If Not atrNode Is Nothing Then
                sValue = nodCheck.Attributes(sName).Value
            End If

        Catch excEx As Exception
            LogEx.LogException(excEx)
        Finally
            GetAttribute = sValue
        End Try
    End Function


    Public Function XMLCode(ByVal sMediaPath As String) As String
        Dim sValue As String = sMediaPath
        Try
            ' & goes first so the entities added below are not escaped again: "a<b" gives
            ' "a&lt;b", not "a&amp;lt;b".
            sValue = sValue.Replace("&", "&amp;")
            sValue = sValue.Replace("""", "&quot;")
            sValue = sValue.Replace("'", "&apos;")
            sValue = sValue.Replace("<", "&lt;")
            sValue = sValue.Replace(">", "&gt;")

        Catch excEx As Exception
            LogEx.LogException(excEx)
        Finally
            XMLCode = sValue
        End Try
    End Function

    ''' <summary>
    ''' Only the first readable property whose name matches ignoring case is tested, so False means
    ''' there is no such property or its value differs; the value comparison uses late-bound VB
    ''' equality.
    ''' </summary>
    Public Function IsPropertyMatched(ByVal sProperty As String, ByVal sValue As String) As Boolean
        Dim propInfo As PropertyInfo
        Dim bMatched As Boolean = False
        Try
            For Each propInfo In Me.GetType.GetProperties
                If propInfo.CanRead = True Then
                    If propInfo.Name.ToUpper = sProperty.ToUpper Then
                        If propInfo.GetValue(Me, Nothing) = sValue Then
                            bMatched = True
                        End If
                        Exit For
                    End If
                End If
            Next
        Catch excEx As Exception
            LogEx.LogException(excEx)
        Finally
            IsPropertyMatched = bMatched
        End Try
    End Function
End Class
