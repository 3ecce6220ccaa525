using System;
using System.Linq;
using System.Windows.Forms;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    static public class DataBindingUtils
    {
        /// <summary>
        /// Extension method to call ReadValue on all bindings for a given datasource.
        /// <remarks>Enumerable Cast guarantees that the resultant lambda expression yields a collection of type <see cref="Binding"/> </remarks>
        /// </summary>
        /// <param name="context"></param>
        /// <param name="dataSource"></param>
        public static void RefreshBindings(this BindingContext context, Object dataSource)
        {
            // Each binding re-reads its value from the data source. context[dataSource] returns
            // the binding manager for that source, creating one if none exists.
            foreach (var b in from Binding b in context[dataSource].Bindings select b)
                b.ReadValue();
        }
    }
}
