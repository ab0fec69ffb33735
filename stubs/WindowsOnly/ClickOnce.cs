// Stand-in for ClickOnce (System.Deployment.Application), which Mono ships empty: the program here
// is never installed by ClickOnce, so IsNetworkDeployed is false and there is no deployment to update.
namespace System.Deployment.Application
{
	public sealed class ApplicationDeployment
	{
		private ApplicationDeployment()
		{
		}

		public static bool IsNetworkDeployed
		{
			get { return false; }
		}

		public static ApplicationDeployment CurrentDeployment
		{
			get { throw new InvalidOperationException("The application was not installed by ClickOnce."); }
		}

		public UpdateCheckInfo CheckForDetailedUpdate()
		{
			return new UpdateCheckInfo();
		}

		public bool Update()
		{
			return false;
		}
	}

	public sealed class UpdateCheckInfo
	{
		public bool UpdateAvailable
		{
			get { return false; }
		}
	}

	public class DeploymentDownloadException : Exception
	{
	}
}
