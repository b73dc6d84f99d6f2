namespace SampleProject.ViewModel.ParameterSettings
{
    /// <summary>
    /// Contract for a parameter settings page holding a parameter grid with favourites and an
    /// out-of-range option.
    /// </summary>
    public interface IParameterSettingPage
    {
        void InitParameterDataGridItems();

        bool EnableOutOfRange { get; set; }

        void SaveFavorite();
    }
}
