/*
 * Empty base that each task's parameter class derives from for SetStatus.
 */
namespace SampleProject.Model.TrialRun
{
	public abstract class TaskParameterBase
	{
		protected TaskParameterBase()
		{
		}
	}
}
