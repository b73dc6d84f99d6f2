/*
 * Builds one alarm-solution row from a SolutionInfo: it copies the solution text, takes the link
 * visibility from the alarm id, loads an optional image from the error image folder, and turns the
 * solution's parameter ids into Parameter entries from the product's parameter database.
 * DisplaySolution appends a figure reference to the text.
 */
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using SampleProject.Model.Alarm;
using SampleProject.Model.DeteriorationDiagnosis;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Properties;

namespace SampleProject.ViewModel.Alarm
{
    public class SolutionItem : ViewModelBase
    {
        public SolutionItem()
        {
        }

        public SolutionItem(string productNo, SolutionInfo solutionInfo)
        {
            Solution = solutionInfo.Solution;
            DeteriorationDiagnosisLinkVisibility = Model.DeteriorationDiagnosis.DeteriorationDiagnosis.GetLinkVisibility(solutionInfo.AlarmId);

            if (!string.IsNullOrWhiteSpace((solutionInfo.ImageFileName)))
            {
                // Only built when the file name is not blank; otherwise Image stays null.
                Image = new BitmapImage(new System.Uri("/Images/Errors/" + solutionInfo.ImageFileName, System.UriKind.Relative));
            }

            foreach (var parameterId in solutionInfo.ParameterIDList)
            {
                // Ids with no match in the database are skipped, and a repeated id adds its match
                // again.
                var parameter = WelvarexManager.Instance.GetParameterDB(productNo).Where(x => x.Id == parameterId).FirstOrDefault();
                if (parameter != null)
                {
                    Parameters.Add(parameter);
                }
            }
            ParameterCategoryId = solutionInfo.ParameterCategoryId;
        }

        public string Solution
        {
            get { return solution; }
            set
            {
                solution = value;
                // DisplaySolution is derived from this value, so its binding is told to refresh.
                this.OnPropertyChanged(() => DisplaySolution);
            }
        }

        public string DisplaySolution
        {
            // Solution "Check cable" with FigureNo 3 gives "Check cable (" + Resources.Figure + "
            // 3)"; a FigureNo of 0 or below gives the text alone.
            get { return $"{Solution}{(FigureNo > 0 ? $" ({Resources.Figure} {FigureNo})" : string.Empty)}"; }
        }

        public ImageSource Image { get; set; }

        public List<Parameter> Parameters { get; set; } = new List<Parameter>();

        /// <summary>
        /// Stays Collapsed when the parameterless constructor is used.
        /// </summary>
        public Visibility DeteriorationDiagnosisLinkVisibility { get; private set; } = Visibility.Collapsed;

        public int ParameterCategoryId { get; set; }

        public int FigureNo { get; set; }

        private string solution;
    }
}
