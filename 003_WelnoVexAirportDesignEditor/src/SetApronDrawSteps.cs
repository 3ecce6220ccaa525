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
			// A stored step count below the control's own minimum is replaced by 36 before it is shown.
			if (FSGlobal.MakeApronSteps < apronStepCount.Minimum)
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
