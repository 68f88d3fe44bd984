''' <summary>
''' The command radio buttons of FrmVehicleCtrl: checking one shows the page of its command's
''' parameters, as the handlers of the other radio buttons do.
''' </summary>
Partial Public Class FrmVehicleCtrl

    ''' <summary>
    ''' CheckedChanged is raised both when a button gains the check and when it loses it. When the
    ''' check moves from one button to another, the handler of the button losing it sees Checked
    ''' False and does nothing. Only the handler of the newly checked button calls ShowTab. Each
    ''' handler here tests its own button rather than sender.
    ''' </summary>
    Private Sub RadioButtonACCAlert_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonACCAlert.CheckedChanged
        ' Setting Checked to True from code raises the event too, so a selection made by the form
        ' itself shows the same page as a click would.
        If RadioButtonACCAlert.Checked Then
            ' The argument names the page to show. Most handlers pass a name with the
            ' ClassMyTabPage prefix, but six pass a bare TabPage name. A new handler should
            ' therefore copy the exact name of its page rather than the prefix of its neighbours.
            ShowTab("ClassMyTabPageACCAlert")
        End If
    End Sub

    ''' <summary>
    ''' Unchecking AutoTake leaves the shown page as it is; only a check switches it.
    ''' </summary>
    Private Sub RadioButtonAutoTake_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonAutoTake.CheckedChanged
        If RadioButtonAutoTake.Checked Then
            ShowTab("ClassMyTabPageAutoTake")
        End If
    End Sub

    ''' <summary>
    ''' The CancelAlert page appears only on the check, never on the uncheck.
    ''' </summary>
    Private Sub RadioButtonCancelAlert_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonCancelAlert.CheckedChanged
        If RadioButtonCancelAlert.Checked Then
            ShowTab("ClassMyTabPageCancelAlert")
        End If
    End Sub

    ''' <summary>
    ''' ChannelAlert follows the same check-only rule, with the ClassMyTabPage form of the name.
    ''' </summary>
    Private Sub RadioButtonChannelAlert_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonChannelAlert.CheckedChanged
        If RadioButtonChannelAlert.Checked Then
            ShowTab("ClassMyTabPageChannelAlert")
        End If
    End Sub

    ''' <summary>
    ''' ComControl shows its page only when its button turns checked.
    ''' </summary>
    Private Sub RadioButtonComControl_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonComControl.CheckedChanged
        If RadioButtonComControl.Checked Then
            ShowTab("ClassMyTabPageComControl")
        End If
    End Sub

    ''' <summary>
    ''' Contrast passes the ClassMyTabPage name form; the uncheck is ignored.
    ''' </summary>
    Private Sub RadioButtonContrast_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonContrast.CheckedChanged
        If RadioButtonContrast.Checked Then
            ShowTab("ClassMyTabPageContrast")
        End If
    End Sub

    ''' <summary>
    ''' CorrectTime is one of the six buttons whose page name lacks the ClassMy prefix; keep this
    ''' exact string if the page is renamed.
    ''' </summary>
    Private Sub RadioButtonCorrectTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonCorrectTime.CheckedChanged
        If RadioButtonCorrectTime.Checked Then
            ShowTab("TabPageCorrectTime")
        End If
    End Sub

    ''' <summary>
    ''' Distance: check-only, ClassMyTabPage name; SetDistance below has a page of its own.
    ''' </summary>
    Private Sub RadioButtonDistance_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonDistance.CheckedChanged
        If RadioButtonDistance.Checked Then
            ShowTab("ClassMyTabPageDistance")
        End If
    End Sub

    ''' <summary>
    ''' DriveLongTime shows its page on the check only.
    ''' </summary>
    Private Sub RadioButtonDriveLongTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonDriveLongTime.CheckedChanged
        If RadioButtonDriveLongTime.Checked Then
            ShowTab("ClassMyTabPageDriveLongTime")
        End If
    End Sub

    ''' <summary>
    ''' GuaiDian passes a TabPage name, without the ClassMy prefix.
    ''' </summary>
    Private Sub RadioButtonGuaiDian_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonGuaiDian.CheckedChanged
        If RadioButtonGuaiDian.Checked Then
            ShowTab("TabPageGuaiDian")
        End If
    End Sub

    ''' <summary>
    ''' LedAlert also passes a bare TabPage name.
    ''' </summary>
    Private Sub RadioButtonLedAlert_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonLedAlert.CheckedChanged
        If RadioButtonLedAlert.Checked Then
            ShowTab("TabPageLedAlert")
        End If
    End Sub

    ''' <summary>
    ''' Light: check-only, ClassMyTabPage name.
    ''' </summary>
    Private Sub RadioButtonLight_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonLight.CheckedChanged
        If RadioButtonLight.Checked Then
            ShowTab("ClassMyTabPageLight")
        End If
    End Sub

    ''' <summary>
    ''' Listen: the uncheck raised when another button takes the check is ignored.
    ''' </summary>
    Private Sub RadioButtonListen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonListen.CheckedChanged
        If RadioButtonListen.Checked Then
            ShowTab("ClassMyTabPageListen")
        End If
    End Sub

    ''' <summary>
    ''' LongTimeWorkMode passes a TabPage name, unlike the DriveLongTime handler above.
    ''' </summary>
    Private Sub RadioButtonLongTimeWorkMode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonLongTimeWorkMode.CheckedChanged
        If RadioButtonLongTimeWorkMode.Checked Then
            ShowTab("TabPageLongTimeWorkMode")
        End If
    End Sub

    ''' <summary>
    ''' LowSpeedAlert: check-only, ClassMyTabPage name.
    ''' </summary>
    Private Sub RadioButtonLowSpeedAlert_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonLowSpeedAlert.CheckedChanged
        If RadioButtonLowSpeedAlert.Checked Then
            ShowTab("ClassMyTabPageLowSpeedAlert")
        End If
    End Sub

    ''' <summary>
    ''' Msg and TaxiMsg below each pass the name of a different page.
    ''' </summary>
    Private Sub RadioButtonMsg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonMsg.CheckedChanged
        If RadioButtonMsg.Checked Then
            ShowTab("ClassMyTabPageMsg")
        End If
    End Sub

    ''' <summary>
    ''' OilAlert shows its page on the check only.
    ''' </summary>
    Private Sub RadioButtonOilAlert_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonOilAlert.CheckedChanged
        If RadioButtonOilAlert.Checked Then
            ShowTab("ClassMyTabPageOilAlert")
        End If
    End Sub

    ''' <summary>
    ''' PhoneSet: check-only, ClassMyTabPage name.
    ''' </summary>
    Private Sub RadioButtonPhoneSet_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonPhoneSet.CheckedChanged
        If RadioButtonPhoneSet.Checked Then
            ShowTab("ClassMyTabPagePhoneSet")
        End If
    End Sub

    ''' <summary>
    ''' PhotoColor, PhotoTest, ReadPhoto and TakePhoto each pass a different page name.
    ''' </summary>
    Private Sub RadioButtonPhotoColor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonPhotoColor.CheckedChanged
        If RadioButtonPhotoColor.Checked Then
            ShowTab("ClassMyTabPagePhotoColor")
        End If
    End Sub

    ''' <summary>
    ''' PhotoTest shows its page on the check only.
    ''' </summary>
    Private Sub RadioButtonPhotoTest_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonPhotoTest.CheckedChanged
        If RadioButtonPhotoTest.Checked Then
            ShowTab("ClassMyTabPagePhotoTest")
        End If
    End Sub

    ''' <summary>
    ''' Position: check-only, ClassMyTabPage name.
    ''' </summary>
    Private Sub RadioButtonPosition_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonPosition.CheckedChanged
        If RadioButtonPosition.Checked Then
            ShowTab("ClassMyTabPagePosition")
        End If
    End Sub

    ''' <summary>
    ''' ReadPhoto: the uncheck is ignored.
    ''' </summary>
    Private Sub RadioButtonReadPhoto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonReadPhoto.CheckedChanged
        If RadioButtonReadPhoto.Checked Then
            ShowTab("ClassMyTabPageReadPhoto")
        End If
    End Sub

    ''' <summary>
    ''' This handler does no more than call ShowTab when Reset becomes checked.
    ''' </summary>
    Private Sub RadioButtonReset_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonReset.CheckedChanged
        If RadioButtonReset.Checked Then
            ShowTab("ClassMyTabPageReset")
        End If
    End Sub

    ''' <summary>
    ''' Saturation: check-only, ClassMyTabPage name.
    ''' </summary>
    Private Sub RadioButtonSaturation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonSaturation.CheckedChanged
        If RadioButtonSaturation.Checked Then
            ShowTab("ClassMyTabPageSaturation")
        End If
    End Sub

    ''' <summary>
    ''' SendSms passes a TabPage name without the ClassMy prefix.
    ''' </summary>
    Private Sub RadioButtonSendSms_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonSendSms.CheckedChanged
        If RadioButtonSendSms.Checked Then
            ShowTab("TabPageSendSms")
        End If
    End Sub

    ''' <summary>
    ''' SetDistance passes its own page name, apart from Distance above.
    ''' </summary>
    Private Sub RadioButtonSetDistance_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonSetDistance.CheckedChanged
        If RadioButtonSetDistance.Checked Then
            ShowTab("ClassMyTabPageSetDistance")
        End If
    End Sub

    ''' <summary>
    ''' Sleep, like Reset, only calls ShowTab when checked.
    ''' </summary>
    Private Sub RadioButtonSleep_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonSleep.CheckedChanged
        If RadioButtonSleep.Checked Then
            ShowTab("ClassMyTabPageSleep")
        End If
    End Sub

    ''' <summary>
    ''' StopAlert: check-only, ClassMyTabPage name.
    ''' </summary>
    Private Sub RadioButtonStopAlert_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonStopAlert.CheckedChanged
        If RadioButtonStopAlert.Checked Then
            ShowTab("ClassMyTabPageStopAlert")
        End If
    End Sub

    ''' <summary>
    ''' TTS shows its page on the check only.
    ''' </summary>
    Private Sub RadioButtonTTS_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonTTS.CheckedChanged
        If RadioButtonTTS.Checked Then
            ShowTab("ClassMyTabPageTTS")
        End If
    End Sub

    ''' <summary>
    ''' TakePhoto: the uncheck is ignored.
    ''' </summary>
    Private Sub RadioButtonTakePhoto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonTakePhoto.CheckedChanged
        If RadioButtonTakePhoto.Checked Then
            ShowTab("ClassMyTabPageTakePhoto")
        End If
    End Sub

    ''' <summary>
    ''' TaxiMsg passes its own page name, apart from Msg.
    ''' </summary>
    Private Sub RadioButtonTaxiMsg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonTaxiMsg.CheckedChanged
        If RadioButtonTaxiMsg.Checked Then
            ShowTab("ClassMyTabPageTaxiMsg")
        End If
    End Sub

    ''' <summary>
    ''' TransMode: check-only, ClassMyTabPage name.
    ''' </summary>
    Private Sub RadioButtonTransMode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonTransMode.CheckedChanged
        If RadioButtonTransMode.Checked Then
            ShowTab("ClassMyTabPageTransMode")
        End If
    End Sub

    ''' <summary>
    ''' Update shows its page on the check only.
    ''' </summary>
    Private Sub RadioButtonUpdate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonUpdate.CheckedChanged
        If RadioButtonUpdate.Checked Then
            ShowTab("ClassMyTabPageUpdate")
        End If
    End Sub

    ''' <summary>
    ''' WeiYiAlert: check-only, ClassMyTabPage name.
    ''' </summary>
    Private Sub RadioButtonWeiYiAlert_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonWeiYiAlert.CheckedChanged
        If RadioButtonWeiYiAlert.Checked Then
            ShowTab("ClassMyTabPageWeiYiAlert")
        End If
    End Sub

    ''' <summary>
    ''' WorkSheetSet is the last of the six handlers passing a TabPage name.
    ''' </summary>
    Private Sub RadioButtonWorkSheetSet_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonWorkSheetSet.CheckedChanged
        If RadioButtonWorkSheetSet.Checked Then
            ShowTab("TabPageWorkSheetSet")
        End If
    End Sub

End Class
