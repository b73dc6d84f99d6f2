/*
 * Contract for one additional-info block: it reports per-item byte sizes and then fills itself
 * from received data starting at an index.
 */
namespace SampleProject.Drivers.PANATERM7.A7Command.DriveRecorderAdditionalinfoData
{
    /// <summary>
    /// ドライブレコーダーの付加情報の1ブロック（項目ごとのバイト数と、受信データからの読込み）
    /// </summary>
    public interface IDriveRecorderAdditionalinfoData
    {
        int[] GetDataSizeList();

        void SetData(byte[] data, int index);
    }
}
