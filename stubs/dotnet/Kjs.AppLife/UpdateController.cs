// Stand-in for the AppLife Update controller and its notify-icon display: components that hold the
// settings the designer code gives them. The update service itself is not rebuilt (the editor's
// own update check is SYRITIAUtil.TryUpdate).
using System;
using System.ComponentModel;
using System.Drawing;

namespace Kjs.AppLife.Update.Controller
{
    public class UpdateController : Component
    {
        public UpdateController(IContainer container) { if (container != null) container.Add(this); }

        public Guid ApplicationId { get; set; }
        public bool BypassProxyOnLocal { get; set; }
        public string PublicKeyToken { get; set; }
        public string UpdateLocation { get; set; }
        public bool UseHostAssemblyVersion { get; set; }
    }

    public class UpdateNotifyIconDisplay : Component, ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }

        public UpdateNotifyIconDisplay(IContainer container) { if (container != null) container.Add(this); }

        public string ApplicationName { get; set; }
        public string NoUpdateCustomText { get; set; }
        public Icon NoUpdateIcon { get; set; }
        public Image NoUpdateImageLarge { get; set; }
        public string ReadyToApplyCustomText { get; set; }
        public Icon ReadyToApplyIcon { get; set; }
        public Image ReadyToApplyImageLarge { get; set; }
        public string SummaryCustomText { get; set; }
        public UpdateController UpdateController { get; set; }
    }
}
