/*
 * Keeps a completion flag per setup page, creating one false entry for every SetupPageTypes value
 * when an instance is built.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SampleProject.ViewModel.Setup;

namespace SampleProject.Model.Setup
{
    public class SetupInfo
    {
        public Dictionary<SetupPageTypes, bool> PageCompletionStatus { get; set; } = Enum.GetValues(typeof(SetupPageTypes))
                                                      .Cast<SetupPageTypes>()
                                                      .ToDictionary(pageType => pageType, pageType => false);
    }
}
