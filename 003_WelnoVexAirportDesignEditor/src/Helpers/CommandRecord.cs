namespace WelnoVex.AirportDesignEditor.Helpers
{
    using System;
    using System.Windows.Forms;

    /// <summary>
    /// a command definition read from a delimited line
    /// </summary>
    public class CommandRecord
    {
        #region Public Types ...
        /// <summary>
        /// create a command record
        /// </summary>
        public CommandRecord()
        {
        }

        /// <summary>
        /// create a command command record by splitting data
        /// </summary>
        /// <param name="data">the text to split</param>
        public CommandRecord(string data)
        {
            // The expected layout is six '|'-separated fields:
            // type|primary|qualifier|action|pro|private, e.g. "K|Ctrl|S|Save|N|N".
            string[] items = data.Split('|');

            // A line with the wrong field count is shown to the user. A line with fewer than
            // six fields is not parsed further and gives CommandType.None with an empty Action,
            // which the Commands search reads for every record.
            if (items.Length != 6)
            {
                MessageBox.Show(data);
                if (items.Length < 6)
                {
                    this.CommandType = CommandType.None;
                    this.Action = string.Empty;
                    return;
                }
            }

            switch (items[0])
            {
                case "K":
                    this.CommandType = CommandType.Key;
                    break;
                case "M":
                    this.CommandType = CommandType.Menu;
                    break;
                case "B":
                    this.CommandType = CommandType.Button;
                    break;
                // An unrecognised or empty type code gives CommandType.None instead of an error.
                default:
                    this.CommandType = CommandType.None;
                    break;
            }
            
            this.Primary = items[1];
            this.Qualifier = items[2];
            this.Action = items[3];
            // Only an exact upper-case "Y" counts as true. "y", "Yes" or any other value gives
            // false.
            this.RequiresProKey = items[4] == "Y" ? true : false;
            this.IsPrivateCommand = items[5] == "Y" ? true : false;
        }
        #endregion

        #region Properties ...
        /// <summary>
        /// the command being refenced
        /// </summary>
        public CommandType CommandType { get; private set; }

        /// <summary>
        /// the first command
        /// </summary>
        public string Primary { get; private set; }

        /// <summary>
        /// the second command for 2 keystroke commands
        /// </summary>
        public string Qualifier { get; private set; }

        /// <summary>
        /// does this command require a pro version
        /// </summary>
        public bool RequiresProKey { get; private set; }

        /// <summary>
        /// do we want this command to show up to internal users
        /// </summary>
        public bool IsPrivateCommand { get; private set; }

        /// <summary>
        /// the command issued
        /// </summary>
        public string Action { get; private set; }
        #endregion
    }
}
