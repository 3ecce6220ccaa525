namespace LanneDex
{
    using System.Collections.Generic;

    /// <summary>
    /// Defines a single item on the menu 
    /// </summary>
    public class PluginMenuItem
    {
        /// <summary>
        /// Location on the host menu at which to default this item.
        /// </summary>
        public MenuLocation HostLocation;
        
        /// <summary>
        /// The name of this item as it will appear to the user
        /// </summary>
        public string Name;

        /// <summary>
        /// The argument that will be passed to the Execute method in IPlugin should
        /// this menu item be selected
        /// </summary>
        public int Index;

        /// <summary>
        /// Indicates that this menu item should be drawn as checked
        /// </summary>
        public bool IsChecked;

        /// <summary>
        /// A list of sub menu items
        /// </summary>
        public List<PluginMenuItem> MenuItems;
    }
}
