/*
 * A DataGrid that forces a repaint while the user scrolls sideways, by nudging its Width during
 * the scroll. On load it finds the template's ScrollViewer named "DG_ScrollViewer" and hooks its
 * ScrollChanged event. It also creates two 100 ms timers. A large horizontal scroll starts the
 * first timer, which sets Width just below ActualWidth; a later small or no horizontal change
 * starts the second timer, which sets Width back to NaN. Unloading stops both timers and unhooks
 * the scroll event. IsTouched follows touch down and touch up.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Threading;
using SolveRex.Utilities.Helpers;

namespace SolveRex.CustomControls
{
  public class CustomDataGrid : DataGrid
  {
    public CustomDataGrid()
    {
      Loaded += CustomDataGrid_Loaded;
      Unloaded += CustomDataGrid_UnLoaded;
    }

    /// <summary>
    /// Read only in Loaded, so setting it to false after the grid has loaded does not remove the
    /// scroll handling.
    /// </summary>
    public static readonly DependencyProperty IsDispCorrectEnabledProperty
        = DependencyProperty.Register("IsDispCorrectEnabled", typeof(bool), typeof(CustomDataGrid), new PropertyMetadata(true));
    public bool IsDispCorrectEnabled
    {
      get { return (bool)GetValue(IsDispCorrectEnabledProperty); }
      set { SetValue(IsDispCorrectEnabledProperty, value); }
    }

    // 横の表示制御に使用
    private ScrollViewer scrollViewer;

    // DataGridの再描画制御に使用
    private DispatcherTimer redrawTimer;

    // DataGridの再描画制御の微調整量
    private double redrawOffset = 1E-10;

    // DataGridの再描画制御の閾値
    private double redrawThreshold = 0.1;
    // DataGridの再描画制御（指定時間後）に使用
    private DispatcherTimer redrawAfterTimer;

    public bool IsTouched
    {
      get { return (bool)GetValue(IsTouchedProperty); }
      set { SetValue(IsTouchedProperty, value); }
    }

    public static readonly DependencyProperty IsTouchedProperty =
      DependencyProperty.Register("IsTouched", typeof(bool), typeof(CustomDataGrid), new PropertyMetadata(false));

    /// <summary>
    /// DataGridの大幅な変更を行うと取りきれない領域
    /// （見えなくなった領域）が発生することへの対応
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void CustomDataGrid_Loaded(object sender, RoutedEventArgs e)
    {
      // IsDispCorrectEnabled =　True のときに処理を実施
      if (IsDispCorrectEnabled == true)
      {
        // このElementから、表示領域に関わるScrollViewerを取得
        scrollViewer = TreeHelper.FindVisualChild<ScrollViewer>(this, "DG_ScrollViewer");

        // If the named ScrollViewer is not found, no timers are created and the scroll event is
        // never hooked, so the workaround is simply inactive.
        if (scrollViewer != null)
        {
          // 横のスクロール操作を検知
          scrollViewer.ScrollChanged += DataGrid_ScrollChanged;

          // 横のスクロール操作を中リアルタイムに再描画
          if (redrawTimer == null)
          {
            // Timers are recreated on each load because Unloaded sets both fields to null.
            redrawTimer = new DispatcherTimer();
            redrawTimer.Interval = System.TimeSpan.FromMilliseconds(100);
            redrawTimer.Tick += DataGrid_ReDraw;
          }

          // スクロール後に幅の指定を解除
          if (redrawAfterTimer == null)
          {
            redrawAfterTimer = new DispatcherTimer();
            redrawAfterTimer.Interval = System.TimeSpan.FromMilliseconds(100);
            redrawAfterTimer.Tick += DataGrid_ReDrawAfter;
          }
        }
      }
    }

    /// <summary>
    /// Unloadedに登録
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void CustomDataGrid_UnLoaded(object sender, RoutedEventArgs e)
    {
      // DispatchTimerを止める（止めないとメモリリーク）
      if (redrawTimer != null)
      {
        // Stopping and dropping the timers and detaching from ScrollChanged releases the
        // references that would otherwise keep this grid alive after it leaves the tree.
        redrawTimer.Stop();
        redrawTimer = null;
      }
      if (redrawAfterTimer != null)
      {
        redrawAfterTimer.Stop();
        redrawAfterTimer = null;
      }

      // イベントを止める(止めないとメモリリーク）
      if (scrollViewer != null)
      {
        scrollViewer.ScrollChanged -= DataGrid_ScrollChanged;
        scrollViewer = null;
      }
    }

    /// <summary>
    /// Scroll状態の変化を取得
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void DataGrid_ScrollChanged(object sender, ScrollChangedEventArgs e)
    {
      // Tick頻度以上に変更があった時のみチェック
      if (Math.Abs(e.HorizontalChange) > redrawThreshold && !redrawTimer.IsEnabled)
      {
        // A horizontal change above 0.1 while the redraw timer is idle only schedules a redraw;
        // further large changes during those 100 ms are ignored until the timer has fired.
        redrawTimer.Start();
        return;
      }

      // Tick間隔以内に動きがなかったら処理をする
      if (Width.Equals(Double.NaN) == false)
      {
        // Width is not NaN only after DataGrid_ReDraw has pinned it, so automatic sizing is
        // restored only when a pinned width needs undoing.
        redrawAfterTimer.Start();
      }
    }

    // 表示領域再描画
    // Note : モニタの拡張領域をdata gridが超えると一部が見えなくなるので、その対応を行う
    private void DataGrid_ReDraw(object sender, EventArgs e)
    {
      double newSize;

      // 微妙なサイズ変更でも、再描画が起きる。再描画のたびにwidthを変更することで再描画を起こす
      // 強制再描画を行っても起きるが、微妙に不具合があるため、この方法を選択
      // 表示領域のActual値に対し、値を微妙に変えて再描画
      newSize = ActualWidth - redrawOffset;

      // The clamp covers an ActualWidth smaller than the offset, such as 0, which would otherwise
      // give a negative width.
      if (newSize < 0)
      {
        Width = 0;
      }
      else
      {
        Width = newSize;
      }

      // 処理後はいったん停止
      redrawTimer.Stop();
    }

    private void DataGrid_ReDrawAfter(object sender, EventArgs e)
    {
      // NaN returns Width to automatic sizing, undoing the width pinned by DataGrid_ReDraw.
      Width = Double.NaN;
      redrawAfterTimer.Stop();
    }

    public void ScrollToHome()
    {
      // The lookup is done here when Loaded did not find the ScrollViewer or skipped the lookup;
      // if it is still missing, the call does nothing.
      if (scrollViewer == null)
      {
        scrollViewer = TreeHelper.FindVisualChild<ScrollViewer>(this, "DG_ScrollViewer");
      }
      scrollViewer?.ScrollToHome();
    }

    protected override void OnTouchDown(TouchEventArgs e)
    {
      IsTouched = true;

      base.OnTouchDown(e);
    }

    protected override void OnTouchUp(TouchEventArgs e)
    {
      // Only touch up clears the flag here; there is no touch leave override.
      IsTouched = false;

      base.OnTouchUp(e);
    }
  }
}
