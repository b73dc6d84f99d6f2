namespace SampleProject.ViewModel
{
    /// <summary>
    /// パラメータの値が変わったことを受け取るページのインターフェース
    /// </summary>
    public interface IParameterChanged
    {
        /// <summary>
        /// パラメータの値が変わった
        /// </summary>
        void ParameterValueChanged();
    }
}
