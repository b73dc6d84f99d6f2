/*
 * Holds a code with its name and unit. An instance is built from a database entity or copied from
 * another instance, and it can show the name with the unit in brackets.
 */
using SampleProject.Model.Entity.CommunicationSetting;
using SampleProject.ViewModel.CommunicationSetting;

namespace SampleProject.Model.CommunicationSetting
{
    public class RtexCode
    {
        public RtexCode(RtexCodesEntity entity)
        {
            Code = entity.Code;
            Name = entity.Name;
            Unit = entity.Unit;
        }
        /// <summary>
        /// Copies each field, so changing the copy leaves the source unchanged.
        /// </summary>
        public RtexCode(RtexCode source)
        {
            Code = source.Code;
            Name = source.Name;
            Unit = source.Unit;
        }

        public int Code { get; set; }
        public string Name { get; set; }
        public string Unit { get; set; }

        public string NameWithUnit
        {
            get
            {
                // A null, empty or "-" unit shows the bare name. Otherwise Name "Speed" with Unit
                // "r/min" gives "Speed[r/min]".
                if (string.IsNullOrEmpty(this.Unit) || this.Unit == "-")
                {
                    return this.Name;
                }
                return this.Name + "[" + Unit + "]";
            }
        }
    }
}
