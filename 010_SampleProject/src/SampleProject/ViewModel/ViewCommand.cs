namespace SampleProject.ViewModel
{
    /// <summary>
    /// 画面コマンドの対象ウィンドウ (最後に作られた、またはダイアログ (モーダル、モードレス) が閉じて戻ったウィンドウのVM)
    /// </summary>
    public static class ViewCommand
    {
        public static WindowVmBase ShowWindowVm { get; set; }
    }
}
