/*
 * Pairs a product number with its parameter list; the list is kept by reference rather than
 * copied, so later changes made by the caller show here.
 */
using System.Collections.Generic;
namespace SampleProject.Model.ParameterSettings
{
    public class ObjectData
    {
        public ObjectData(string productNo, List<Parameter> parameters)
        {
            this.ProductNo = productNo;
            this.Parameters = parameters;
        }
        public string ProductNo { get; private set; }
        public List<Parameter> Parameters { get; private set; }
    }
}
