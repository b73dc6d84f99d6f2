/*
 * Turns a measured LightParameter into display strings, using the parameter database and the
 * EtherCAT object list to decide whether an object name and an object code are shown. The
 * parameterless constructor and the null guard both leave all four strings empty.
 */
using System.Linq;

using E = SampleProject.Properties.Resources;

namespace SampleProject.Model.WaveGraphic
{
    public class ViewParameterInfo
    {
        public ViewParameterInfo() { }

        public ViewParameterInfo(WaveGraphicData.LightParameter lightParameter, System.Collections.Generic.List<ParameterSettings.Parameter> dbParams, System.Collections.Generic.List<ParameterSettings.EtherCATObject> dbObjects, bool isDisplayObjectIndex)
        {
            if (lightParameter == null || dbParams == null || dbObjects == null) { return; }

            // パラメータ番号に対応するオブジェクト番号が存在するか
            var isObjIndex = dbObjects.Any(x => x.ParameterIds.Contains(lightParameter.Id));

            this.Assrotment = lightParameter.Assrotment.ToString();
            this.No = lightParameter.No.ToString();

            if (isObjIndex)
            {
                var param = dbParams.FirstOrDefault(x => x.Id == lightParameter.Id);
                // The object name replaces the parameter name only when the matching database
                // entry is found and isDisplayObjectIndex is true. The object code is shown
                // whenever the entry is found, regardless of the flag.
                this.Name = param != null && isDisplayObjectIndex ? param.ObjectName : lightParameter.Name;
                this.ObjectIndex = param != null ? param.ObjectCode : Properties.FontIcon.Minus;
            }
            else
            {
                this.Name = lightParameter.Name;
                this.ObjectIndex = Properties.FontIcon.Minus;
            }
        }
        /// <summary>クラス</summary>
        public string Assrotment { get; private set; } = string.Empty;
        /// <summary>番号</summary>
        public string No { get; private set; } = string.Empty;
        /// <summary>ラベル</summary>
        public string Name { get; private set; } = string.Empty;
        /// <summary>オブジェクトインデックス</summary>
        public string ObjectIndex { get; set; } = string.Empty;
    }
}
