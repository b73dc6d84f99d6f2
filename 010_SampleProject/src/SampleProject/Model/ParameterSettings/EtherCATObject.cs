/*
 * Turns a stored object record into a model holding its code, name, data type, flags and the Ids
 * of its linked parameters. It also works out the decimal index and subindex from the hex object
 * code. A second constructor copies another instance so that its lists can be changed apart from
 * the source.
 */
using SampleProject.Types.Enums;
using System.Collections.Generic;
using System.Linq;
namespace SampleProject.Model.ParameterSettings
{
    public class EtherCATObject
    {
        /// <summary>
        /// Starts empty; the record constructor never fills it, and only the copy constructor takes
        /// parameters, from its source.
        /// </summary>
        public List<Parameter> Parameters { get; set; } = new List<Parameter>();
        public EtherCATObject(Entity.ParameterSettings.ObjectsEntity objectsEntity)
        {
            this.ObjectCode = objectsEntity.ObjectCode;
            this.ObjectIndex = objectsEntity.ObjectIndex;
            this.ObjectSubIndex = objectsEntity.ObjectSubIndex;
            this.ObjectName = objectsEntity.ObjectName;
            this.ObjectDataType = objectsEntity.ObjectDataType;
            // A stored flag counts as true only when it is exactly 1; any other number means
            // false.
            this.ObjectReadOnly = objectsEntity.ObjectReadOnly == 1;
            this.IsManufacturesUse = objectsEntity.IsManufacturesUse == 1;

            var paramIdList = new List<int>();
            // Entries that are not integers are dropped, so "3,,x,7" gives [3, 7].
            var parameterData = objectsEntity.ParameterIds.Split(',').ToList();

            foreach (var param in parameterData)
            {
                if (int.TryParse(param, out var paramId))
                {
                    paramIdList.Add(paramId);
                }
            }

            this.ParameterIds = paramIdList;

            // Every 'h' is removed and the rest is split on '-', then both parts are parsed as
            // hex, so "6040h-00h" gives 24640 and 0. A code without '-' or with non-hex parts
            // throws here.
            var objectCodeDummy = this.ObjectCode.Replace("h", string.Empty);
            var hex = objectCodeDummy.Split('-');
            this.ObjectIndexDEC = int.Parse(hex[0], System.Globalization.NumberStyles.HexNumber);
            this.ObjectSubIndexDEC = int.Parse(hex[1], System.Globalization.NumberStyles.HexNumber);
        }
        public EtherCATObject(EtherCATObject source)
        {
            this.ObjectCode = source.ObjectCode;
            this.ObjectIndex = source.ObjectIndex;
            this.ObjectSubIndex = source.ObjectSubIndex;
            this.ObjectName = source.ObjectName;
            this.ObjectDataType = source.ObjectDataType;
            this.ObjectReadOnly = source.ObjectReadOnly;
            this.ParameterIds = new List<int>(source.ParameterIds);
            this.IsManufacturesUse = source.IsManufacturesUse;
            // The lists are new, but the Parameter objects inside them are the same instances as
            // in the source.
            this.Parameters = new List<Parameter>(source.Parameters);
            this.ObjectIndexDEC = source.ObjectIndexDEC;
            this.ObjectSubIndexDEC = source.ObjectSubIndexDEC;
        }
        public string ObjectCode { get; set; }
        public string ObjectIndex { get; set; }
        public string ObjectSubIndex { get; set; }
        public int ObjectIndexDEC { get; private set; }
        public int ObjectSubIndexDEC { get; private set; }
        public string ObjectName { get; set; }
        public string ObjectDataType { get; set; }
        public bool ObjectReadOnly { get; set; }
        public List<int> ParameterIds { get; set; }

        public bool IsManufacturesUse { get; set; }
    }
}
