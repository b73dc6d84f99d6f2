// The application singleton also stands under this name in the files: the one class is PanatermManager.
global using WelvarexManager = SampleProject.Model.Managers.PanatermManager;
