/*
 * Holds a command type and an untyped argument array for the external event handler, which casts
 * the arguments by position, so callers must pass them in the order the handler expects.
 */
namespace Wellalor.Tables.RevitAddin
{
    public class ModelessCommandData
    {
        // FIELDS

        private ModelessCommandType _CommandType;

        private object[] _Arguments;

        // CONSTRUCTORS

        public ModelessCommandData(ModelessCommandType type, params object[] args)
        {
            this.CommandType = type;
            // Through params, a call with no extra arguments gives an empty array here.
            this.Arguments = args;
        }

        // PROPERTIES

        public ModelessCommandType CommandType
        {
            get => this._CommandType;
            set => this._CommandType = value;
        }

        public object[] Arguments
        {
            get => this._Arguments;
            set => this._Arguments = value;
        }
    }
}
