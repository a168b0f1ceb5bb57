' VestLocalization: the maker's localisation library, written for this project (the original is not
' in the repo).
'
' The strings live in a plain XML file shipped next to this assembly, Strings\English.xml:
'   <strings language="English">
'     <string key="PleaseEnterANumericValue">Please enter a numeric value.</string>
'     <string key="RalvaTia.frmCreateCutout.lblRadius">Radius</string>
'     <string key="RalvaTia.frmCreateCutout.lblRadius.ToolTip">Corner radius of the cutout</string>
'     <string key="RalvaTia.frmCreateCutout">Create Cutout</string>
'   </strings>
' A key without a dot is a message or a word asked for with GetString. A control's entry is keyed by
' the full class name of its form, a dot and the control's Name (".ToolTip" for its tool tip); the
' form's own entry (its caption) is the form's full class name alone. A text keeps its leading and
' trailing spaces, because the callers join several texts into one message.
Imports System.IO
Imports System.Xml

Namespace VestLocalization

    ''' <summary>
    ''' Reads and writes the shipped strings file.
    ''' </summary>
    Friend NotInheritable Class StringsFile

        Public Const ToolTipSuffix As String = ".ToolTip"

        Private Shared ReadOnly oLock As New Object

        Private Sub New()
        End Sub

        ''' <summary>Full path of the English strings file next to this assembly.</summary>
        Public Shared ReadOnly Property FilePath() As String
            Get
                Dim strFolder As String = Path.GetDirectoryName(GetType(StringsFile).Assembly.Location)
                Return Path.Combine(Path.Combine(strFolder, "Strings"), "English.xml")
            End Get
        End Property

        ''' <summary>The file's entries (key → text); empty when the file is missing.</summary>
        Public Shared Function Entries() As Dictionary(Of String, String)
            Dim strPath As String = FilePath
            Dim oResult As New Dictionary(Of String, String)(StringComparer.Ordinal)
            If Not File.Exists(strPath) Then
                Debug.WriteLine("VestLocalization: strings file not found: " & strPath)
                Return oResult
            End If
            Dim oDoc As New XmlDocument
            oDoc.PreserveWhitespace = True
            oDoc.Load(strPath)
            For Each oNode As XmlNode In oDoc.SelectNodes("/strings/string")
                Dim oKey As XmlAttribute = oNode.Attributes("key")
                If oKey Is Nothing OrElse oKey.Value = "" Then Continue For
                oResult(oKey.Value) = oNode.InnerText
            Next
            Return oResult
        End Function

        ''' <summary>
        ''' Adds the given entries to the file where it has no entry of that key yet; existing
        ''' entries are kept. Returns the number of entries added.
        ''' </summary>
        Public Shared Function AddMissing(ByVal oNew As IList(Of KeyValuePair(Of String, String))) As Integer
            SyncLock oLock
                Dim strPath As String = FilePath
                Dim oDoc As New XmlDocument
                oDoc.PreserveWhitespace = True
                If File.Exists(strPath) Then
                    oDoc.Load(strPath)
                Else
                    Directory.CreateDirectory(Path.GetDirectoryName(strPath))
                    oDoc.AppendChild(oDoc.CreateXmlDeclaration("1.0", "utf-8", Nothing))
                    oDoc.AppendChild(oDoc.CreateElement("strings"))
                    oDoc.DocumentElement.SetAttribute("language", "English")
                End If
                Dim oRoot As XmlElement = oDoc.DocumentElement
                Dim oKnown As New HashSet(Of String)(StringComparer.Ordinal)
                For Each oNode As XmlNode In oRoot.SelectNodes("string")
                    If oNode.Attributes("key") IsNot Nothing Then oKnown.Add(oNode.Attributes("key").Value)
                Next
                Dim nAdded As Integer = 0
                For Each oPair As KeyValuePair(Of String, String) In oNew
                    If oPair.Key = "" OrElse oKnown.Contains(oPair.Key) Then Continue For
                    Dim oElement As XmlElement = oDoc.CreateElement("string")
                    oElement.SetAttribute("key", oPair.Key)
                    oElement.InnerText = oPair.Value
                    oRoot.AppendChild(oDoc.CreateWhitespace("  "))
                    oRoot.AppendChild(oElement)
                    oRoot.AppendChild(oDoc.CreateWhitespace(vbLf))
                    oKnown.Add(oPair.Key)
                    nAdded += 1
                Next
                If nAdded > 0 Then oDoc.Save(strPath)
                Return nAdded
            End SyncLock
        End Function

        ''' <summary>The key prefix of a control collection's form: its form's full class name.</summary>
        Public Shared Function FormKey(ByVal ctrls As Control.ControlCollection) As String
            If ctrls Is Nothing OrElse ctrls.Owner Is Nothing Then Return ""
            Dim oForm As Control = ctrls.Owner
            If Not TypeOf oForm Is Form Then
                Dim oFound As Form = ctrls.Owner.FindForm()
                If oFound IsNot Nothing Then oForm = oFound
            End If
            Return oForm.GetType().FullName
        End Function

        ''' <summary>Every control in the collection and, recursively, in its children.</summary>
        Public Shared Function AllControls(ByVal ctrls As Control.ControlCollection) As List(Of Control)
            Dim oResult As New List(Of Control)
            If ctrls Is Nothing Then Return oResult
            For Each oCtrl As Control In ctrls
                oResult.Add(oCtrl)
                oResult.AddRange(AllControls(oCtrl.Controls))
            Next
            Return oResult
        End Function

    End Class

    ''' <summary>
    ''' English strings for the tools' messages and the localisation of their forms.
    ''' </summary>
    Public Class ResManager

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The text of a key in the strings file. A key the file does not hold gives the key
        ''' itself, so that a missing entry shows where it is used.
        ''' </summary>
        Public Function GetString(ByVal name As String) As String
            If name Is Nothing Then Return ""
            Dim strText As String = Nothing
            If StringsFile.Entries().TryGetValue(name, strText) Then Return strText
            Debug.WriteLine("VestLocalization: no string for key " & name)
            Return name
        End Function

        ''' <summary>
        ''' Sets the text of every control (recursively) that the strings file holds an entry for,
        ''' and the form's caption (passed ByRef, so the caller's Me.Text is written back).
        ''' </summary>
        Public Sub UpdateFromResourceFile(ByVal ctrls As Control.ControlCollection, ByRef caption As String)
            Dim strForm As String = StringsFile.FormKey(ctrls)
            If strForm = "" Then Exit Sub
            Dim oEntries As Dictionary(Of String, String) = StringsFile.Entries()
            Dim strText As String = Nothing
            If oEntries.TryGetValue(strForm, strText) Then caption = strText
            For Each oCtrl As Control In StringsFile.AllControls(ctrls)
                If String.IsNullOrEmpty(oCtrl.Name) Then Continue For
                If oEntries.TryGetValue(strForm & "." & oCtrl.Name, strText) Then oCtrl.Text = strText
            Next
        End Sub

        ''' <summary>
        ''' Sets the tool tip of every control (recursively) that the strings file holds a
        ''' "Form.Control.ToolTip" entry for.
        ''' </summary>
        Public Sub UpdateToolTipFromResourseFile(ByVal ctrls As Control.ControlCollection, ByVal tooltip As ToolTip)
            If tooltip Is Nothing Then Exit Sub
            Dim strForm As String = StringsFile.FormKey(ctrls)
            If strForm = "" Then Exit Sub
            Dim oEntries As Dictionary(Of String, String) = StringsFile.Entries()
            Dim strText As String = Nothing
            For Each oCtrl As Control In StringsFile.AllControls(ctrls)
                If String.IsNullOrEmpty(oCtrl.Name) Then Continue For
                If oEntries.TryGetValue(strForm & "." & oCtrl.Name & StringsFile.ToolTipSuffix, strText) Then
                    tooltip.SetToolTip(oCtrl, strText)
                End If
            Next
        End Sub

    End Class

    ''' <summary>
    ''' Writes a form's texts into the strings file, as the source a translation starts from.
    ''' </summary>
    Public Class ResWriter

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Adds the form's caption, the text of each control (recursively) and the tool tips of
        ''' the ToolTip objects in col to the strings file, for every control that has no entry
        ''' yet. Entries already in the file are kept. A file that cannot be written is left as
        ''' it is.
        ''' </summary>
        Public Sub SaveToResourceFile(ByVal ctrls As Control.ControlCollection, ByVal caption As String, ByVal col As Object)
            Dim strForm As String = StringsFile.FormKey(ctrls)
            If strForm = "" Then Exit Sub
            Dim oNew As New List(Of KeyValuePair(Of String, String))
            If Not String.IsNullOrEmpty(caption) Then oNew.Add(New KeyValuePair(Of String, String)(strForm, caption))
            Dim oTips As New List(Of ToolTip)
            If col IsNot Nothing AndAlso TypeOf col Is IEnumerable Then
                For Each oItem As Object In CType(col, IEnumerable)
                    If TypeOf oItem Is ToolTip Then oTips.Add(CType(oItem, ToolTip))
                Next
            End If
            For Each oCtrl As Control In StringsFile.AllControls(ctrls)
                If String.IsNullOrEmpty(oCtrl.Name) Then Continue For
                ' Only fixed captions are worth translating: the text of an input box is the user's.
                If Not (TypeOf oCtrl Is TextBoxBase OrElse TypeOf oCtrl Is ListControl OrElse TypeOf oCtrl Is NumericUpDown) Then
                    If Not String.IsNullOrEmpty(oCtrl.Text) Then
                        oNew.Add(New KeyValuePair(Of String, String)(strForm & "." & oCtrl.Name, oCtrl.Text))
                    End If
                End If
                For Each oTip As ToolTip In oTips
                    Dim strTip As String = oTip.GetToolTip(oCtrl)
                    If Not String.IsNullOrEmpty(strTip) Then
                        oNew.Add(New KeyValuePair(Of String, String)(strForm & "." & oCtrl.Name & StringsFile.ToolTipSuffix, strTip))
                        Exit For
                    End If
                Next
            Next
            Try
                StringsFile.AddMissing(oNew)
            Catch ex As Exception
                Debug.WriteLine("VestLocalization: could not write the strings file: " & ex.Message)
            End Try
        End Sub

    End Class

End Namespace
