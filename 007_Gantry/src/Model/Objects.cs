/*
 * Builds a lookup of Object entries from GantryManager's ObjectsConfigs, keyed by main number ×
 * 256 + sub number; for example, main 2 and sub 3 give key 515. Both axis values start at the
 * config's Value.
 */
using System.Collections.Generic;

namespace Gantry.Model
{
    public class Objects
    {
        public Objects()
        {
            ObjectsDic = new Dictionary<int, Object>();
        }

        public Dictionary<int, Object> ObjectsDic { get; private set; }

        internal void ObjectsToDic()
        {
            foreach (var config in GantryManager.Instance.ObjectsConfigs)
            {
                int key = config.ObjectMainNo * 256 + config.ObjectSubNo;
                Object item = new Object();
                item.Values[0] = config.Value;
                item.Values[1] = config.Value;
                item.Config = config;
                ObjectsDic[key] = item;
            }
        }
    }
}
