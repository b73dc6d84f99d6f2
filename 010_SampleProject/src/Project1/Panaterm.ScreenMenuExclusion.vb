Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports BlockEditor2.Model

Namespace Project1
Partial Friend Class Panaterm
    Inherits System.Windows.Forms.Form
#Region "メンバー変数"


    '''' <summary>
    '''' メニュー表示制御
    '''' </summary>
    '''' <param name="Frm"></param>
    '''' <remarks></remarks>
    Private Sub MnuHyouji_Exclusion(ByRef Frm As Object)
        ''ドライバ情報表示
        If uty.UTY_IsLoad("FrmPara") = True Then
            ' Each window's block below is an independent If, so when several windows are open the
            ' greyed entries add up. This routine only ever sets Enabled to False. Nothing here
            ' turns an entry back on, so an entry stays greyed until other code re-enables it.
            ' Indices 0, 7 to 10, 16, 17, 24 and 27 are never touched by this routine.
            Frm.MnuHyouji(5).Enabled = False
            ' Frm is typed Object and Option Strict is Off, so each MnuHyouji(n) access is
            ' late-bound and resolved at run time; a Frm without that member fails only when a
            ' loaded window's block actually runs.
            Frm.MnuHyouji(15).Enabled = False
            Frm.MnuHyouji(18).Enabled = False
            Frm.MnuHyouji(19).Enabled = False
            Frm.MnuHyouji(26).Enabled = False
            ' Index 26 is set before 23 here and in several other lists; since every step only
            ' writes False, the order of lines within a block has no effect on the result.
            Frm.MnuHyouji(23).Enabled = False
            Frm.MnuHyouji(25).Enabled = False
            ' FrmPara leaves entries 1 and 6 untouched, so with only this window loaded those two
            ' keep whatever state other code last gave them.
            Frm.MnuHyouji(28).Enabled = False
        End If

        ''ゲイン調整
        If uty.UTY_IsLoad("FrmGadj") = True Then
            ' FrmGadj greys the same set as FrmPara, with entry 1 in place of 5: 1, 15, 18, 19,
            ' 23, 25, 26 and 28.
            Frm.MnuHyouji(1).Enabled = False
            Frm.MnuHyouji(15).Enabled = False
            Frm.MnuHyouji(18).Enabled = False
            Frm.MnuHyouji(19).Enabled = False
            Frm.MnuHyouji(26).Enabled = False
            Frm.MnuHyouji(23).Enabled = False
            Frm.MnuHyouji(25).Enabled = False
            Frm.MnuHyouji(28).Enabled = False
        End If

        ''Fitゲイン調整
        If uty.UTY_IsLoad("FrmFitGain") = True Then
            ' Compared with FrmGadj, FrmFitGain drops entry 15 and adds 5 and 6, giving nine
            ' greyed entries.
            Frm.MnuHyouji(1).Enabled = False
            Frm.MnuHyouji(5).Enabled = False
            Frm.MnuHyouji(6).Enabled = False
            Frm.MnuHyouji(18).Enabled = False
            Frm.MnuHyouji(19).Enabled = False
            Frm.MnuHyouji(26).Enabled = False
            Frm.MnuHyouji(23).Enabled = False
            Frm.MnuHyouji(25).Enabled = False
            Frm.MnuHyouji(28).Enabled = False
        End If

        ''FitゲインLoad
        If uty.UTY_IsLoad("FrmFitGain2Load") = True Then
            ' Here entry 1 is greyed unconditionally; only the FrmFitGain2 and FrmFitGain2Result
            ' blocks make it depend on GLB_ComEnable and GLB_UserLevel.
            Frm.MnuHyouji(1).Enabled = False
            Frm.MnuHyouji(5).Enabled = False
            Frm.MnuHyouji(6).Enabled = False
            Frm.MnuHyouji(12).Enabled = False
            Frm.MnuHyouji(14).Enabled = False
            Frm.MnuHyouji(18).Enabled = False
            ' FrmFitGain2Load leaves 19, 23 and 26 alone, all of which FrmFitGain greys.
            Frm.MnuHyouji(25).Enabled = False
            Frm.MnuHyouji(28).Enabled = False
        End If

        ''Fitゲイン
        If uty.UTY_IsLoad("FrmFitGain2") = True Then
            ' Entry 1 is greyed only when GLB_ComEnable is nonzero and GLB_UserLevel is 0 or 1; at
            ' level 2 or above it stays available.
            If GLB_ComEnable <> Glb0.EnumComEnable.UseRs232C AndAlso GLB_UserLevel < 2 Then
                ' For example, with GLB_ComEnable different from UseRs232C and GLB_UserLevel 1,
                ' entry 1 is greyed; with GLB_ComEnable equal to UseRs232C it is left alone at any
                ' level.
                Frm.MnuHyouji(1).Enabled = False
            End If
            ' Apart from the conditional entry 1, this list is identical to FrmFitGain2Load's: 5,
            ' 6, 12, 14, 18, 25 and 28.
            Frm.MnuHyouji(5).Enabled = False
            Frm.MnuHyouji(6).Enabled = False
            Frm.MnuHyouji(12).Enabled = False
            Frm.MnuHyouji(14).Enabled = False
            Frm.MnuHyouji(18).Enabled = False
            Frm.MnuHyouji(25).Enabled = False
            Frm.MnuHyouji(28).Enabled = False
        End If
        If uty.UTY_IsLoad("FrmFitGain2Result") = True Then
            ' The same user level rule as FrmFitGain2 applies to entry 1 here, but this window
            ' greys fewer other entries.
            If GLB_ComEnable <> Glb0.EnumComEnable.UseRs232C AndAlso GLB_UserLevel < 2 Then
                Frm.MnuHyouji(1).Enabled = False
            End If
            ' The entries greyed here, 5, 18, 25 and 28, are a subset of the FrmFitGain2 list, so
            ' 6, 12 and 14 stay as they are while only the result window is open.
            Frm.MnuHyouji(5).Enabled = False
            Frm.MnuHyouji(18).Enabled = False
            Frm.MnuHyouji(25).Enabled = False
            Frm.MnuHyouji(28).Enabled = False
        End If

        ''ＦＦＴ解析
        If uty.UTY_IsLoad("FrmFft") = True Then
            ' Entry 28 is greyed before the condition is checked, so FrmFft greys it whatever the
            ' link settings are.
            Frm.MnuHyouji(28).Enabled = False
            ' Entries 1 to 4 are greyed only when GLB_ComEnable is 0 and GLB_Baud_High is set;
            ' otherwise only entry 28 is affected.
            If GLB_ComEnable = Glb0.EnumComEnable.UseRs232C AndAlso GLB_Baud_High = True Then
                ' With GLB_ComEnable equal to UseRs232C and GLB_Baud_High True, this block greys
                ' 1, 2, 3, 4 and 28; with GLB_Baud_High False it greys 28 only.
                Frm.MnuHyouji(1).Enabled = False
                Frm.MnuHyouji(2).Enabled = False
                Frm.MnuHyouji(3).Enabled = False
                Frm.MnuHyouji(4).Enabled = False
            End If
        End If

        ''波形モニタ
        If uty.UTY_IsLoad("FrmGraph") = True Then
            ' FrmGraph greys entry 28 and nothing else, the smallest effect of any window in this
            ' routine.
            Frm.MnuHyouji(28).Enabled = False
        End If

        ''アサイン設定
        If uty.UTY_IsLoad("FrmAssign") = True Then
            ' The fifteen unconditional entries here, plus 6 and 1 to 4 below, make up the full
            ' twenty-index set; with GLB_ComEnable not UseRs232C and GLB_Baud_High True, FrmAssign
            ' greys exactly what FrmWizard does.
            Frm.MnuHyouji(5).Enabled = False
            Frm.MnuHyouji(12).Enabled = False
            Frm.MnuHyouji(15).Enabled = False
            Frm.MnuHyouji(11).Enabled = False
            Frm.MnuHyouji(13).Enabled = False
            Frm.MnuHyouji(14).Enabled = False
            Frm.MnuHyouji(18).Enabled = False
            Frm.MnuHyouji(19).Enabled = False
            Frm.MnuHyouji(26).Enabled = False
            Frm.MnuHyouji(20).Enabled = False
            Frm.MnuHyouji(21).Enabled = False
            Frm.MnuHyouji(22).Enabled = False
            Frm.MnuHyouji(23).Enabled = False
            Frm.MnuHyouji(25).Enabled = False
            Frm.MnuHyouji(28).Enabled = False
            ' For FrmAssign, entry 6 depends on GLB_ComEnable alone.
            If GLB_ComEnable <> Glb0.EnumComEnable.UseRs232C Then
                Frm.MnuHyouji(6).Enabled = False
            End If
            ' Entries 1 to 4 depend on GLB_Baud_High alone, whatever GLB_ComEnable is, unlike the
            ' FrmFft block.
            If GLB_Baud_High = True Then
                Frm.MnuHyouji(1).Enabled = False
                Frm.MnuHyouji(2).Enabled = False
                Frm.MnuHyouji(3).Enabled = False
                Frm.MnuHyouji(4).Enabled = False
            End If
        End If

        ''手動ゲインチューニング
        If uty.UTY_IsLoad("FrmSelretia") = True OrElse uty.UTY_IsLoad("FrmSelretiaSetting") = True Then
            ' Either of the two tuning windows being loaded is enough to grey these entries.
            Frm.MnuHyouji(14).Enabled = False
            ' Both tuning windows share this one block, so loading both greys the same three
            ' entries, 14, 25 and 28, as loading either one.
            Frm.MnuHyouji(25).Enabled = False
            Frm.MnuHyouji(28).Enabled = False
        End If

        ''オートチューニング調整
        If uty.UTY_IsLoad("FrmAadj") = True Then
            ' FrmAadj greys only 25 and 28.
            Frm.MnuHyouji(25).Enabled = False
            Frm.MnuHyouji(28).Enabled = False
        End If

        ''速度制御
        If uty.UTY_IsLoad("FrmSpsr") = True Then
            ' FrmSpsr adds entry 12 to the 25 and 28 pair used by FrmAadj.
            Frm.MnuHyouji(12).Enabled = False
            Frm.MnuHyouji(25).Enabled = False
            Frm.MnuHyouji(28).Enabled = False
        End If

        ''電源投入制御設定
        If uty.UTY_IsLoad("FrmWizard") = True Then
            ' FrmWizard, FrmRtexCom and FrmGantry grey the same twenty indices, which are every
            ' index this routine ever touches.
            Frm.MnuHyouji(1).Enabled = False
            ' Entries 1 to 4 are greyed here unconditionally, without the GLB_Baud_High test that
            ' FrmFft and FrmAssign apply.
            Frm.MnuHyouji(2).Enabled = False
            Frm.MnuHyouji(3).Enabled = False
            Frm.MnuHyouji(4).Enabled = False
            Frm.MnuHyouji(5).Enabled = False
            Frm.MnuHyouji(6).Enabled = False
            Frm.MnuHyouji(11).Enabled = False
            Frm.MnuHyouji(12).Enabled = False
            Frm.MnuHyouji(13).Enabled = False
            Frm.MnuHyouji(14).Enabled = False
            Frm.MnuHyouji(15).Enabled = False
            Frm.MnuHyouji(18).Enabled = False
            Frm.MnuHyouji(19).Enabled = False
            Frm.MnuHyouji(26).Enabled = False
            Frm.MnuHyouji(20).Enabled = False
            Frm.MnuHyouji(21).Enabled = False
            Frm.MnuHyouji(22).Enabled = False
            Frm.MnuHyouji(23).Enabled = False
            Frm.MnuHyouji(25).Enabled = False
            Frm.MnuHyouji(28).Enabled = False
        End If

        ''オブジェクトモニタ
        If uty.UTY_IsLoad("FrmObjectMonitor") = True Then
            ' FrmObjectMonitor leaves entry 18 as it is, which most of the larger lists grey; it
            ' greys 20 and 21 instead.
            Frm.MnuHyouji(1).Enabled = False
            Frm.MnuHyouji(5).Enabled = False
            Frm.MnuHyouji(15).Enabled = False
            Frm.MnuHyouji(19).Enabled = False
            Frm.MnuHyouji(26).Enabled = False
            Frm.MnuHyouji(20).Enabled = False
            Frm.MnuHyouji(21).Enabled = False
            Frm.MnuHyouji(23).Enabled = False
            Frm.MnuHyouji(25).Enabled = False
            Frm.MnuHyouji(28).Enabled = False
        End If

        ''ブロックエディタ
        If uty.UTY_IsLoad("FrmBlockEditor") = True Or BlockEditorManager.Instance.IsWindowVisible = True Then
            ' Or evaluates both operands, so BlockEditorManager.Instance is read on every call,
            ' even when FrmBlockEditor is loaded.
            Frm.MnuHyouji(1).Enabled = False
            ' These seven entries, 1, 5, 15, 18, 23, 25 and 28, are greyed whichever of the two
            ' conditions made the block run.
            Frm.MnuHyouji(5).Enabled = False
            Frm.MnuHyouji(15).Enabled = False
            Frm.MnuHyouji(18).Enabled = False
            Frm.MnuHyouji(23).Enabled = False
            Frm.MnuHyouji(25).Enabled = False
            Frm.MnuHyouji(28).Enabled = False
            ' ブロックエディタ起動中かどうか
            If uty.UTY_IsLoad("FrmBlockEditor") Then
                ' The inner test calls UTY_IsLoad again and ignores the manager; when
                ' FrmBlockEditor is loaded and the manager window is also visible, only 26 is
                ' added and 19 and 21 are left alone.
                Frm.MnuHyouji(26).Enabled = False
            Else
                ' This branch is reached only when the block ran because BlockEditorManager
                ' reported its window visible while FrmBlockEditor is not loaded.
                Frm.MnuHyouji(19).Enabled = False
                Frm.MnuHyouji(21).Enabled = False
            End If
        End If

        ''ブロックモニタ
        If uty.UTY_IsLoad("FrmBlockMonitor") = True Then
            ' FrmBlockMonitor greys 18, 26 and 28; FrmProgMonitor below drops 26 from that set.
            Frm.MnuHyouji(18).Enabled = False
            Frm.MnuHyouji(26).Enabled = False
            Frm.MnuHyouji(28).Enabled = False
        End If

        ''プログラムモニタ
        If uty.UTY_IsLoad("FrmProgMonitor") = True Then
            Frm.MnuHyouji(18).Enabled = False
            Frm.MnuHyouji(28).Enabled = False
        End If

        '直接編集：診断
        If uty.UTY_IsLoad("FrmDtrDiag") = True Then
            ' FrmDtrDiag matches FrmObjectMonitor's list except that it greys 18 and leaves 20 and
            ' 23.
            Frm.MnuHyouji(1).Enabled = False
            Frm.MnuHyouji(5).Enabled = False
            Frm.MnuHyouji(15).Enabled = False
            Frm.MnuHyouji(18).Enabled = False
            Frm.MnuHyouji(19).Enabled = False
            Frm.MnuHyouji(26).Enabled = False
            Frm.MnuHyouji(21).Enabled = False
            Frm.MnuHyouji(25).Enabled = False
            Frm.MnuHyouji(28).Enabled = False
        End If

        ''Real To Ex Com Setup
        If uty.UTY_IsLoad("FrmRtexCom") = True Then
            ' This list is the same full set as FrmWizard and FrmGantry.
            Frm.MnuHyouji(1).Enabled = False
            Frm.MnuHyouji(2).Enabled = False
            Frm.MnuHyouji(3).Enabled = False
            Frm.MnuHyouji(4).Enabled = False
            Frm.MnuHyouji(5).Enabled = False
            Frm.MnuHyouji(6).Enabled = False
            Frm.MnuHyouji(11).Enabled = False
            Frm.MnuHyouji(12).Enabled = False
            Frm.MnuHyouji(13).Enabled = False
            Frm.MnuHyouji(14).Enabled = False
            Frm.MnuHyouji(15).Enabled = False
            Frm.MnuHyouji(18).Enabled = False
            Frm.MnuHyouji(19).Enabled = False
            Frm.MnuHyouji(26).Enabled = False
            Frm.MnuHyouji(20).Enabled = False
            Frm.MnuHyouji(21).Enabled = False
            Frm.MnuHyouji(22).Enabled = False
            Frm.MnuHyouji(23).Enabled = False
            Frm.MnuHyouji(25).Enabled = False
            Frm.MnuHyouji(28).Enabled = False
        End If

        ' パラメータ一括コピー

        If uty.UTY_IsLoad("FrmMppeCopy") = True Then
            ' Entries 2 to 4, 6, 20 to 22 and 25 stay as they are while FrmMppeCopy is loaded.
            Frm.MnuHyouji(1).Enabled = False
            ' Entry 13 is greyed here without 11, as in the ModMotorAutoSetup block, whereas
            ' FrmAssign and the full-set windows grey both.
            Frm.MnuHyouji(5).Enabled = False
            Frm.MnuHyouji(12).Enabled = False
            Frm.MnuHyouji(13).Enabled = False
            Frm.MnuHyouji(14).Enabled = False
            Frm.MnuHyouji(15).Enabled = False
            Frm.MnuHyouji(18).Enabled = False
            Frm.MnuHyouji(19).Enabled = False
            Frm.MnuHyouji(26).Enabled = False
            Frm.MnuHyouji(23).Enabled = False
            Frm.MnuHyouji(28).Enabled = False
        End If

        '位置決めユーティリティ
        If uty.UTY_IsLoad("FrmGantry") = True Then
            ' Because the routine only ever writes False, once any of FrmWizard, FrmRtexCom or
            ' FrmGantry is loaded the final menu state is the same whatever other windows are
            ' open.
            Frm.MnuHyouji(1).Enabled = False
            Frm.MnuHyouji(2).Enabled = False
            Frm.MnuHyouji(3).Enabled = False
            Frm.MnuHyouji(4).Enabled = False
            Frm.MnuHyouji(5).Enabled = False
            Frm.MnuHyouji(6).Enabled = False
            Frm.MnuHyouji(11).Enabled = False
            Frm.MnuHyouji(12).Enabled = False
            Frm.MnuHyouji(13).Enabled = False
            Frm.MnuHyouji(14).Enabled = False
            Frm.MnuHyouji(15).Enabled = False
            Frm.MnuHyouji(18).Enabled = False
            Frm.MnuHyouji(19).Enabled = False
            Frm.MnuHyouji(26).Enabled = False
            Frm.MnuHyouji(20).Enabled = False
            Frm.MnuHyouji(21).Enabled = False
            Frm.MnuHyouji(22).Enabled = False
            Frm.MnuHyouji(23).Enabled = False
            Frm.MnuHyouji(25).Enabled = False
            Frm.MnuHyouji(28).Enabled = False
        End If

        ''パラメータ自動設定
        If ModMotorAutoSetup.IsWindowVisible() = True Then
            ' This block tests window visibility through ModMotorAutoSetup rather than UTY_IsLoad.
            ' Unlike every other window here, it leaves entry 28 untouched, along with 2, 3 and
            ' 11.
            Frm.MnuHyouji(1).Enabled = False
            ' Entry 4 is greyed here without 2 and 3, whereas FrmFft and FrmAssign grey 1 to 4
            ' together.
            Frm.MnuHyouji(4).Enabled = False
            Frm.MnuHyouji(5).Enabled = False
            Frm.MnuHyouji(6).Enabled = False
            Frm.MnuHyouji(12).Enabled = False
            Frm.MnuHyouji(13).Enabled = False
            Frm.MnuHyouji(14).Enabled = False
            Frm.MnuHyouji(15).Enabled = False
            Frm.MnuHyouji(18).Enabled = False
            Frm.MnuHyouji(19).Enabled = False
            Frm.MnuHyouji(26).Enabled = False
            Frm.MnuHyouji(20).Enabled = False
            Frm.MnuHyouji(21).Enabled = False
            Frm.MnuHyouji(22).Enabled = False
            Frm.MnuHyouji(23).Enabled = False
            ' Leaving out 2, 3, 11 and 28 from the full twenty-index set, this list greys sixteen
            ' entries.
            Frm.MnuHyouji(25).Enabled = False
        End If

    End Sub

#End Region
End Class

End Namespace
