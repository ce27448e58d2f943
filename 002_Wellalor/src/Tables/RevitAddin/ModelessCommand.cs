namespace Wellalor.Tables.RevitAddin
{
    /// <summary>
    /// Single-slot handoff between the UI and the external event handler. Make overwrites, so the
    /// last command wins, and Take reads without clearing.
    /// </summary>
    public class ModelessCommand
    {
        // FIELDS
        // The command data that the external event will be instancied of

        private ModelessCommandData _data;

        // CONSTRUCTORS

        public ModelessCommand()
        {
            this._data = (ModelessCommandData) null;
        }

        // PUBLIC METHODS
        public void Make(ModelessCommandData commandData)
        {
            lock (this)
                this._data = commandData;
        }

        public ModelessCommandData Take()
        {
            ModelessCommandData data;
            lock (this)
                data = this._data;
            return data;
        }
    }
}
