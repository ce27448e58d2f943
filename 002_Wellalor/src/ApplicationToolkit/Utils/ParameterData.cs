namespace Wellalor.ApplicationToolkit.Utils
{
    /// <summary>
    /// Named system parameter with its value and source.
    /// </summary>
    public class ParameterData
    {
        /// <summary>
        /// Name, Value and Source are plain fields with no checks, so any value, including null, is
        /// kept as given.
        /// </summary>
        private string _Name;

        /// <summary>
        /// System name
        /// </summary>
        public string Name
        {
            get
            {
                return this._Name;
            }
            set
            {
                this._Name = value;
            }
        }

        private object _Value;

        /// <summary>
        /// System value associated with the <see cref="Name">name</see>
        /// </summary>
        public object Value
        {
            get
            {
                return this._Value;
            }
            set
            {
                this._Value = value;
            }
        }

        private string _Source;

        /// <summary>
        /// Source of system value
        /// </summary>
        public string Source
        {
            get
            {
                return this._Source;
            }
            set
            {
                this._Source = value;
            }
        }

        /// <summary>
        /// Initializes an instance of this class
        /// </summary>
        public ParameterData(string name, object value, string source = null)
        {
            this.Name = string.Empty;
            this.Value = null;
            this.Source = null;

            // The arguments overwrite the defaults above exactly as passed, so a null name ends up
            // null rather than empty.
            this.Name = name;
            this.Value = value;
            this.Source = source;
        }
    }
}
