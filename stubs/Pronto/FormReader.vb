' Stand-in for the notetaker's system framework (namespace Pronto): the screen reader that joins a
' form to braille and speech. It prints what the device would speak ("speech: ...") and show on the
' braille line ("braille: ..."). Device keys D1 to D4 are the keys F1 to F4.
Imports System.Xml

Namespace Pronto
    Public Class FormReader
        Public Class clsControl
            Public C As Control
            Public BRLDescription As String = ""
            Public SPCDescription As String = ""

            Public Sub New(ByVal ctl As Control)
                C = ctl
            End Sub
        End Class

        Public Class clsLocalisationData
            Public AutoSpeech As String = ""
        End Class

        Public Event ON_DeviceKey(ByVal c As clsControl, ByVal ie As Keyboard.clsDeviceKeys, ByRef Consumed As Boolean)
        Public Event ON_NeedDescription(ByVal C As clsControl)
        Public Event ON_SpeechOut(ByVal C As clsControl, ByRef content As String, ByRef label As String, ByRef ContentSpeechControl As ParserControl)
        Public Event ON_BrailleOut(ByVal C As clsControl, ByRef S As String, ByRef A As String)
        Public Event ON_MenuClosed(ByVal manually As Boolean)

        Private ReadOnly m_Form As Form
        Private ReadOnly m_Localisation As New Dictionary(Of Control, clsLocalisationData)
        Private m_IsFocusedElementMessage As Boolean

        Public Sub New(ByVal form As Form, ByVal flag As Boolean)
            m_Form = form
            form.KeyPreview = True
            AddHandler form.KeyDown, AddressOf Form_KeyDown
            AddHandler form.MenuComplete, Sub() RaiseEvent ON_MenuClosed(True)
            Attach(form)
        End Sub

        Private Sub Attach(ByVal parent As Control)
            AddHandler parent.ControlAdded, Sub(sender As Object, e As ControlEventArgs) AttachControl(e.Control)
            For Each ctl As Control In parent.Controls
                AttachControl(ctl)
            Next
        End Sub

        Private Sub AttachControl(ByVal ctl As Control)
            AddHandler ctl.GotFocus, AddressOf Control_GotFocus
            AddHandler ctl.TextChanged, AddressOf Control_TextChanged
            Attach(ctl)
        End Sub

        Public ReadOnly Property IsFocusedElementMessage() As Boolean
            Get
                Return m_IsFocusedElementMessage
            End Get
        End Property

        Private Function Focused() As Control
            Dim ctl As Control = m_Form.ActiveControl
            If ctl Is Nothing Then ctl = m_Form
            Return ctl
        End Function

        Private Sub Speak(ByVal ctl As Control, ByVal focusMessage As Boolean)
            Dim content As String = ctl.Text
            Dim label As String = ""
            Dim parser As ParserControl = Nothing
            m_IsFocusedElementMessage = focusMessage
            RaiseEvent ON_SpeechOut(New clsControl(ctl), content, label, parser)
            m_IsFocusedElementMessage = False
            If Not String.IsNullOrEmpty(content) Then SpeechOut(content, True, Nothing, False)
        End Sub

        Private Sub SendBraille(ByVal ctl As Control)
            Dim c As New clsControl(ctl)
            RaiseEvent ON_NeedDescription(c)
            Dim text As String = ctl.Text
            Dim description As String = c.BRLDescription
            RaiseEvent ON_BrailleOut(c, text, description)
            Report("braille: " & (description & " " & text).Trim)
        End Sub

        Private Sub Control_GotFocus(ByVal sender As Object, ByVal e As EventArgs)
            Speak(DirectCast(sender, Control), True)
            SendBraille(DirectCast(sender, Control))
        End Sub

        Private Sub Control_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
            If sender Is m_Form.ActiveControl Then SendBraille(DirectCast(sender, Control))
        End Sub

        Private Sub Form_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If e.KeyCode < Keys.F1 OrElse e.KeyCode > Keys.F4 Then Exit Sub
            Dim consumed As Boolean = False
            RaiseEvent ON_DeviceKey(New clsControl(Focused()), New Keyboard.clsDeviceKeys("D" & (e.KeyCode - Keys.F1 + 1).ToString), consumed)
            e.Handled = consumed
        End Sub

        ''' <summary>The program has something to say: the focused control's speech, as the handler leaves it.</summary>
        Public Sub GotInfo()
            Speak(Focused(), False)
        End Sub

        Public Sub SpeechOut(ByVal text As String, ByVal interrupt As Boolean, ByVal parser As Object, ByVal spell As Boolean)
            Report("speech: " & text)
        End Sub

        Public Function LocalisationData(ByVal ctl As Control) As clsLocalisationData
            If Not m_Localisation.ContainsKey(ctl) Then m_Localisation(ctl) = New clsLocalisationData
            Return m_Localisation(ctl)
        End Function

        Public Sub SetDefaultButton(ByVal bt As Button)
            m_Form.AcceptButton = bt
        End Sub

        Public Sub SetCancelButton(ByVal bt As Button)
            m_Form.CancelButton = bt
        End Sub

        ''' <summary>
        ''' Control texts from the form's section of the language file, where it exists; an entry's
        ''' attribute AutoSpeech is what the device speaks after that control's content.
        ''' </summary>
        Public Sub LocalizeControls(ByVal file As String, ByVal reserved As Object)
            Dim section As XmlElement = FindSection(file, m_Form.Name)
            If section Is Nothing Then Exit Sub
            For Each entry As XmlElement In section.ChildNodes.OfType(Of XmlElement)()
                Dim found() As Control = m_Form.Controls.Find(entry.Name, True)
                If found.Length = 0 Then Continue For
                found(0).Text = entry.InnerText
                LocalisationData(found(0)).AutoSpeech = entry.GetAttribute("AutoSpeech")
            Next
        End Sub

        ''' <summary>Public String fields from the language file; section "" is the type's own name.</summary>
        Public Sub LocalizeStrings(ByVal obj As Object, ByVal file As String, ByVal section As String)
            If section = "" Then section = obj.GetType.Name
            ReadFields(obj, FindSection(file, section))
        End Sub

        Public Shared Sub ReadUserData(ByVal obj As Object, ByVal file As String, ByVal section As String)
            ReadFields(obj, FindSection(file, section))
        End Sub

        Public Shared Sub WriteUserData(ByVal obj As Object, ByVal file As String, ByVal section As String)
            Dim path As String = DataFile(file)
            Dim doc As New XmlDocument
            If IO.File.Exists(path) Then doc.Load(path) Else doc.AppendChild(doc.CreateElement("DATA"))
            Dim old As XmlNode = doc.DocumentElement.SelectSingleNode(section)
            If old IsNot Nothing Then doc.DocumentElement.RemoveChild(old)
            Dim sec As XmlElement = doc.CreateElement(section)
            For Each f As Reflection.FieldInfo In obj.GetType.GetFields()
                Dim value As Object = f.GetValue(obj)
                sec.AppendChild(doc.CreateElement(f.Name)).InnerText = If(value Is Nothing, "", value.ToString)
            Next
            doc.DocumentElement.AppendChild(sec)
            doc.Save(path)
        End Sub

        Private Shared Function FindSection(ByVal file As String, ByVal section As String) As XmlElement
            Dim path As String = DataFile(file)
            If Not IO.File.Exists(path) Then Return Nothing
            Dim doc As New XmlDocument
            doc.Load(path)
            Return TryCast(doc.DocumentElement.SelectSingleNode(section), XmlElement)
        End Function

        Private Shared Sub ReadFields(ByVal obj As Object, ByVal section As XmlElement)
            If section Is Nothing Then Exit Sub
            For Each f As Reflection.FieldInfo In obj.GetType.GetFields()
                Dim entry As XmlNode = section.SelectSingleNode(f.Name)
                If entry IsNot Nothing Then f.SetValue(obj, Convert.ChangeType(entry.InnerText, f.FieldType, Globalization.CultureInfo.InvariantCulture))
            Next
        End Sub
    End Class
End Namespace
