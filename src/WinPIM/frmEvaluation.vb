' Lets the user pick which edition to use and saves that choice. Load fills the form's strings,
' shows the remaining days and restores the saved edition. Once Timer1 ticks, the evaluate button
' is enabled. Until then, FormClosing refuses to close the form while blnLogout is set. Choosing
' evaluate, either directly or after the registration dialog, stores the edition, posts a
' tab-separated message to frmMain.txtMsg and closes the form.
Namespace WinPIM
Friend Class frmEvaluation

    Public blnUserOperated As Boolean 'フォームの初期表示の際ユーザからの操作ではないため、ログアウトしないようにする
    Public blnLogout As Boolean 'フォームの初期表示の際ログアウトしないようにする
    '■ cmdCode_Click
    ' 処理概要
    '   ・登録コードボタンクリックに対する処理
    '   ・認証コード入力画面を表示する
    '■Remarks
    ' 
    Private Sub cmdCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCode.Click
        frmRegist.ShowDialog()
        frmRegist.Dispose()
        ' Runs the evaluate path however the registration dialog was closed, so the edition is
        ' saved and this form closes as well.
        cmdEvaluate_Click(cmdEvaluate, New System.EventArgs())
    End Sub

    '■ cmdEvaluate_Click
    ' 処理概要
    '   ・使用するエディションをiniファイルに保存する。
    '■Remarks
    ' 
    Private Sub cmdEvaluate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEvaluate.Click
        blnUserOperated = True 'ログインフラグを示す変数にユーザ操作だとわかるように代入
        blnLogout = False 'ログアウトフラグを示す変数にログアウト不要フラグを立てる
        Dim Edition As Integer
        'iniファイルに使用するエディションを保存
        If optPersonal.Checked = True Then
            Edition = 1
        End If
        If optBusiness.Checked = True Then
            Edition = 2
        End If
        ' Edition stays 0 when neither paid option is checked, so that case counts as the free
        ' edition; for example, optFree checked gives Edition 0 and blnFreeEdition True.
        Dim blnFreeEdition As Boolean = (Edition = 0)
        Class5.smethod_2("WinPIM", "Setting", "UseEdition", Edition) 'エディションをiniファイルに保存する。
        ' The message holds three tab-separated fields: version, user, and blnFreeEdition as text.
        frmMain.txtMsg.Text = Class5.sAppVersion & vbTab & Class5.string_4 & vbTab & blnFreeEdition
        Me.Close() 'フォームを閉じる
    End Sub

    '■ cmdHelp_Click
    ' 処理概要
    '   ・ヘルプボタンクリックに対する処理
    '   ・ヘルプを表示する関数をCallする
    '■Remarks
    ' 
    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Class5.smethod_15(Me, 260)
    End Sub

    '■ cmdOrder_Click
    ' 処理概要
    '   ・ご購入ボタンクリックに対する処理
    '   ・感謝頁を表示する関数をCallする
    '■Remarks
    ' 
    Private Sub cmdOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOrder.Click
        WinPIM15.Common.ShowOrderPage(Me)
    End Sub

    '■ cmdQuit_Click
    ' 処理概要
    '   ・終了ボタンクリックに対する処理
    '■Remarks
    ' 
    Private Sub cmdQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQuit.Click
        ' A disabled evaluate button means Timer1 has not ticked yet, so blnLogout is left
        ' unchanged and FormClosing can still cancel the close.
        If cmdEvaluate.Enabled = True Then
            'ログイン成功していない状態ならログアウトフラグを示す変数にログアウト不要フラグを立てる
            blnLogout = False
        End If
        Me.Close() 'フォームを閉じる
    End Sub



    '■ frmEvaluation_FormClosing
    ' 処理概要
    '   ・FormClosingイベント時の処理
    '■Remarks
    '
    Private Sub frmEvaluation_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' This form only ever sets blnLogout to False, so a True value can only arrive through the
        ' public field before Timer1 enables the evaluate button.
        If blnLogout And cmdEvaluate.Enabled = False Then
            e.Cancel = True 'ログアウトを行うフラグが立っていて、かつ評価ボタンが有効になっていない状態なら、フォームを閉じられないようにする。
        End If

    End Sub

    '■ frmEvaluation_Load
    ' 処理概要
    '   ・Load時の処理
    '   ・文字列定数の設定を行う
    '■Remarks
    ' 
    Private Sub frmEvaluation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'フォームのアイコンを解除
        Me.Icon = Nothing

        Class5.common_0.ResourceLoadFormStrings(Me)
        '残り日数
        Dim egg As Integer = WinPIM15.Common.GetRemainingDays()
        lblUses.Text = ResourceStrings.FormatString(22407, egg, "", "")

        'iniファイルから使用するエディションを取得
        Select Case Class5.smethod_1("WinPIM", "Setting", "UseEdition", 1)
            Case 0
                '無料版の設定
                optFree.Checked = True
            Case 1
                optPersonal.Checked = True
            Case 2
                optBusiness.Checked = True
        End Select
        ' When exactly 30 days remain, the free edition is forced and the paid options are locked,
        ' which overrides the stored choice read above.
        If egg = 30 Then
            optFree.Checked = True
            optPersonal.Enabled = False
            optBusiness.Enabled = False
        End If
    End Sub

    '■ Timer1_Tick
    ' 処理概要
    '   ・Timerイベント実行時の処理
    '   ・評価ボタンを有効にし、タイマーを停止する
    '■Remarks
    ' 
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        cmdEvaluate.Enabled = True
        ' Turning the timer off makes the enable happen only once.
        Timer1.Enabled = False
    End Sub

    '■ llblCompare_LinkClicked
    ' 処理概要
    '   ・比較表リンククリック時の処理
    '   ・ウェブページを開く
    '■Remarks
    ' 
    Private Sub llblCompare_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llblCompare.LinkClicked
        WinPIM15.Common.OpenCompareTable()
    End Sub
End Class
End Namespace
