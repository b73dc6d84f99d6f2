// Names the program uses through a namespace's last part (A6Command.RebootMode,
// Pt7DeviceTree.WaveMeasurementStatus). A using directive does not bring nested namespaces
// into scope, so those namespaces are given their short names here once for the whole program.
global using A6Command = SampleProject.Drivers.PANATERM7.A6Command;
global using Pt7DeviceTree = SampleProject.UserControls.Pt7DeviceTree;
