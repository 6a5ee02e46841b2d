''' <summary>
''' The settings screen. The values live in the reader's own config (appSettings, key = field
''' name), which AllDownload also reads; Form1 and Form2 read the fields each time they act.
''' </summary>
Public Class Form3

    Private asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
    Private stCurrentDir As String = System.IO.Path.GetDirectoryName(asm.Location)
    ''' <summary>
    ''' This is the program's own .config file next to the executable. The tests read and restore it
    ''' as Wis2.exe.config.
    ''' </summary>
    Private appConfigPath As String = asm.Location & ".config"

    '■記事を更新するプログラムのパス
    Public WIAExecPath As String = stCurrentDir & "\WInfoAgent.exe"

#Region "環境設定オブジェクト定義"
    '■ 右キーで記事を開く (左右キーの入れ替え)
    Public RLChangeFlag As Boolean = False
    '■ 左右キーの移動量 (件)
    Public RLScrollAmount As Integer = 5
    '■ 高速スクロール
    Public XcrawlScrollFlag As Boolean = True
    Public XcrawlScrollAmount As Integer = 3
    '■ 記事のスクロール量 (文字)
    Public DescriptionAmount As Integer = 50
    Public DescriptionXcrawlAmount As Integer = 100
    '■ 次と前を逆にする 真＝1、偽＝0
    Public NextReverse As Integer = 0
    '■ ダウンロード後に回線を自動切断
    Public AutoDisconnect As Boolean = True
    '■ HTMLコンテンツを内蔵ブラウザでなく標準ブラウザで開く
    Public UnuseIEComponent As Boolean = False
#End Region

    ''' <summary>
    ''' Sets a field only for the keys it knows. Keys that are missing keep the defaults above, and
    ''' other keys are skipped. A value that CBool or CInt cannot convert throws and stops the loop
    ''' partway, so the fields read before it keep their new values.
    ''' </summary>
    Public Sub LoadSettings()
        Dim UsrCnfDoc As New Xml.XmlDocument
        UsrCnfDoc.Load(appConfigPath)

        ' <add key="" value="" />
        For Each node As Xml.XmlNode In UsrCnfDoc("configuration")("appSettings")
            ' Comments and other child nodes of appSettings are skipped by this name test.
            If node.Name = "add" Then
                Dim value As String = node.Attributes.GetNamedItem("value").Value
                Select Case node.Attributes.GetNamedItem("key").Value
                    Case "RLChangeFlag"
                        ' SetValue writes booleans with CStr, so the file holds "True" or "False",
                        ' and CBool reads those back.
                        RLChangeFlag = CBool(value)
                    Case "RLScrollAmount"
                        RLScrollAmount = CInt(value)
                    Case "XcrawlScrollFlag"
                        XcrawlScrollFlag = CBool(value)
                    Case "XcrawlScrollAmount"
                        XcrawlScrollAmount = CInt(value)
                    Case "DescriptionAmount"
                        DescriptionAmount = CInt(value)
                    Case "DescriptionXcrawlAmount"
                        DescriptionXcrawlAmount = CInt(value)
                    Case "NextReverse"
                        NextReverse = CInt(value)
                    Case "AutoDisconnect"
                        AutoDisconnect = CBool(value)
                    Case "UnuseIEComponent"
                        UnuseIEComponent = CBool(value)
                End Select
            End If
        Next
    End Sub

    '-----------------------------------------表示のたびに現在の設定を画面へ
    Private Sub Form3_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        ' VisibleChanged also fires when the form hides, so the controls are filled only on the
        ' way to visible.
        If Me.Visible Then
            CheckBox1.Checked = RLChangeFlag
            ' Setting a NumericUpDown value outside its Minimum to Maximum range throws, so a
            ' stored amount must fit the control's range.
            NumericUpDown1.Value = RLScrollAmount
            CheckBox2.Checked = XcrawlScrollFlag
            NumericUpDown2.Value = XcrawlScrollAmount
            NumericUpDown3.Value = DescriptionAmount
            NumericUpDown4.Value = DescriptionXcrawlAmount
            ' Only the value 1 checks the box; 0 and any other number show it unchecked.
            CheckBox3.Checked = (NextReverse = 1)
            CheckBox4.Checked = AutoDisconnect
            CheckBox5.Checked = UnuseIEComponent
        End If
    End Sub

    '-----------------------------------------OK: すぐに反映して設定ファイルへ保存
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        RLChangeFlag = CheckBox1.Checked
        ' NumericUpDown.Value is a Decimal and is narrowed to Integer here.
        RLScrollAmount = NumericUpDown1.Value
        XcrawlScrollFlag = CheckBox2.Checked
        XcrawlScrollAmount = NumericUpDown2.Value
        DescriptionAmount = NumericUpDown3.Value
        DescriptionXcrawlAmount = NumericUpDown4.Value
        ' IIf returns an Object, 1 or 0, which goes into the integer flag that the file stores.
        NextReverse = IIf(CheckBox3.Checked, 1, 0)
        AutoDisconnect = CheckBox4.Checked
        UnuseIEComponent = CheckBox5.Checked

        ' Only these keys are written; the others in the file, such as SkipRegex, stay.
        Dim UsrCnfDoc As New Xml.XmlDocument
        UsrCnfDoc.Load(appConfigPath)
        Dim settings As Xml.XmlNode = UsrCnfDoc("configuration")("appSettings")
        SetValue(settings, "RLChangeFlag", RLChangeFlag)
        SetValue(settings, "RLScrollAmount", RLScrollAmount)
        SetValue(settings, "XcrawlScrollFlag", XcrawlScrollFlag)
        SetValue(settings, "XcrawlScrollAmount", XcrawlScrollAmount)
        SetValue(settings, "DescriptionAmount", DescriptionAmount)
        SetValue(settings, "DescriptionXcrawlAmount", DescriptionXcrawlAmount)
        SetValue(settings, "NextReverse", NextReverse)
        SetValue(settings, "AutoDisconnect", AutoDisconnect)
        SetValue(settings, "UnuseIEComponent", UnuseIEComponent)
        ' Overwrites the whole file. AllDownload picks up the new values on its next run.
        UsrCnfDoc.Save(appConfigPath)

        Me.Close()
    End Sub

    '-----------------------------------------キャンセル: 設定は変えない
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        ' The fields stay as they were, and the next show copies them back over the unsaved
        ' control values.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Without an Exit in the loop, the last matching add element wins when a key appears twice.
    ''' LoadSettings also ends with the last one, since it assigns in document order. A key that is
    ''' not found gets a new add element at the end of appSettings.
    ''' </summary>
    Private Sub SetValue(ByVal settings As Xml.XmlNode, ByVal key As String, ByVal value As Object)
        Dim add As Xml.XmlElement = Nothing
        For Each node As Xml.XmlNode In settings
            If node.Name = "add" AndAlso node.Attributes.GetNamedItem("key").Value = key Then add = node
        Next
        If add Is Nothing Then
            add = settings.OwnerDocument.CreateElement("add")
            add.SetAttribute("key", key)
            settings.AppendChild(add)
        End If
        add.SetAttribute("value", CStr(value))
    End Sub

End Class
