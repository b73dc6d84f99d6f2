/*
 * Holds the points, title and colours of one series drawn on a current graph with OxyPlot, plus
 * two string tags that identify its line and its Y axis. SetTag builds the line tag from the L
 * codes with an index suffix and the axis tag from the Y codes without one. CompTag checks only
 * the line tag, and GetTag returns both tags.
 */
using OxyPlot;
using System.Collections.Generic;

namespace MotorAutoSetup.Model
{
    public class CurrentGraphLineData
    {
        public List<CurrentGraphPoint> CurrentGraphPointList { get; set; } = new List<CurrentGraphPoint>();

        private string lineTag;
        private string yAxisTag;

        public CurrentGraphLineData()
        {
        }

        // 系列名
        public string Title { get; set; }

        // 軸の色
        public OxyColor AxisColor { get; set; }


        // 線の色
        public OxyColor LineColor { get; set; }

        public enum Code
        {
            Yreal = 0,
            Lreal = 1,
            Ycommand = 2,
            Lcommand = 3
        }

        public bool CompTag(Code lcode, int index)
        {
            // Builds the same text that SetTag stores, so Lreal with index 2 gives "Lreal_2". A Y
            // code never matches, because the line tag is only built from L codes, and the result
            // is false until SetTag has been called.
            var compStr = lcode.ToString() + "_" + index.ToString();
            if (this.lineTag == compStr)
            {
                return true;
            }
            return false;
        }

        public void SetTag(Code code, int index)
        {
            if (code == Code.Yreal)
            {
                // Y codes ignore the index, and a later call with either Y code overwrites the
                // axis tag.
                yAxisTag = Code.Yreal.ToString();
            }
            else if (code == Code.Lreal)
            {
                lineTag = Code.Lreal.ToString() + "_" + index.ToString();
            }
            else if (code == Code.Ycommand)
            {
                yAxisTag = Code.Ycommand.ToString();
            }
            else if (code == Code.Lcommand)
            {
                lineTag = Code.Lcommand.ToString() + "_" + index.ToString();
            }
        }

        public string[] GetTag()
        {
            // The axis tag comes first and the line tag second; either one is null if it was never
            // set.
            return new string[] { this.yAxisTag, this.lineTag };
        }
    }

}
