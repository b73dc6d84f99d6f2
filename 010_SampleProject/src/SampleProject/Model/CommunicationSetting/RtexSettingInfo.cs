/*
 * Groups a label with an observable list of setting items, which raises change notifications when
 * items are added or removed.
 */
using System.Collections.ObjectModel;
using SampleProject.ViewModel.CommunicationSetting;

namespace SampleProject.Model.CommunicationSetting
{
    public class RtexSettingInfo
    {
        public string Label { get; set; }      
        public ObservableCollection<RtexSettingItem> RtexSettingDataList { get; set; }
    }
}
