using System;
using System.Windows.Forms;
using WelnoVex.Flightsim.Helpers;

namespace WelnoVex.AirportDesignEditor
{
	public partial class SetApronDrawSteps : ComponentFactory.Krypton.Toolkit.KryptonForm
	{
		public SetApronDrawSteps()
		{
			InitializeComponent();
			// A stored step count below 36 is raised to 36 before it is shown, even though the
			// control's own minimum is 5.
			if (FSGlobal.MakeApronSteps < 36)
				FSGlobal.MakeApronSteps = 36;

			apronStepCount.Value = FSGlobal.MakeApronSteps;
		}
		void onOkClick(object sender, EventArgs e)
		{
			FSGlobal.MakeApronSteps = (int)apronStepCount.Value;

			Close();
		}
	}
}
