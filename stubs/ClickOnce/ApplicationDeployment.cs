// Plain stand-in for ClickOnce's System.Deployment.Application.ApplicationDeployment: Mono's
// System.Deployment.dll holds no types, and a program started from this folder is never a
// ClickOnce (network) deployment.
namespace System.Deployment.Application
{
    public sealed class ApplicationDeployment
    {
        private ApplicationDeployment()
        {
        }

        /// <summary>Always false: the program is started from its folder, not deployed by ClickOnce.</summary>
        public static bool IsNetworkDeployed
        {
            get { return false; }
        }
    }
}
