' Trial notice form: on load it fills TextBox1 with a fixed multi-line message, and its buttons
' start a purchase through iPodSmartBK1.buyNow, close just this form, or end the whole
' application. When ending, it first opens the vendor site, but only if iPodSmartBK1.TrialVersion
' is true.
Partial Public Class TryloginFrm
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        iPodSmartBK1.buyNow()
    End Sub

    ''' <summary>
    ''' Me.Close closes only this form, while Button3 ends the entire program.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The End statement stops the process at once, without raising form closing events, whether or
    ''' not the browser was opened.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If iPodSmartBK1.TrialVersion Then
            Process.Start("http://www.vendorsite.example")
        End If
        End
    End Sub

    Private Sub TryloginFrm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each sentence ends with vbCrLf, so it shows on its own line when TextBox1 is multiline.
        Dim strTemp As String = ""
        strTemp &= "Thank you for using Dalsafen Product." & vbCrLf
        strTemp &= "This is a trial version for iPod Music Smart Backuper." & vbCrLf
        strTemp &= "It a smart tools for you to backup music from iPod." & vbCrLf
        strTemp &= "So easy to use.We think you will be like it." & vbCrLf
        strTemp &= "The trial version can use all function." & vbCrLf
        strTemp &= "The limit: " & vbCrLf
        strTemp &= "20 file be backuped.Other will be skipped." & vbCrLf
        strTemp &= "-----------------------------------------------" & vbCrLf
        strTemp &= "If you like this software.You can buy and get the full version." & vbCrLf
        ' Appending an empty string plus vbCrLf leaves one blank line at the end of the text.
        strTemp &= "" & vbCrLf

        TextBox1.Text = strTemp
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Any exception from Process.Start, such as having no default browser, is ignored, and On
        ' Error GoTo 0 then restores normal error handling.
        On Error Resume Next
        Process.Start("http://www.vendorsite.example")
        On Error GoTo 0
    End Sub
End Class
