/*
 * Holds one object's raw value per axis; the display properties format each value through Config,
 * which must be set first.
 */
namespace Gantry.Model
{
    public class Object
    {
        public Object() { }

        // Ethernetによる接続した場合:1軸目だけを使用する。, USBの場合:組み込まれているドライブの数から取得する。
        public int[] Values { get; set; } = new int[2];
        public ObjectsConfig Config { get; set; }
        public string Axis1DisplayValue { get => Config.ExchgDecType(Values[0]); }
        public string Axis2DisplayValue { get => Config.ExchgDecType(Values[1]); }
    }
}
