/*
 * Base for units of work that run once, record their errors, and roll up results from child units.
 * DoWork calls the subclass's DoInternWork and turns any exception into text in the two message
 * buffers, returning false instead of throwing. A unit with sub-units stays unfinished after
 * DoWork. UpdateResult then marks it finished only if every child is finished, and copies each
 * child's non-blank messages into the parent's.
 */
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Text;

namespace Wellalor.Tables.RevitAddin
{
    public abstract class JobUnit
    {
        /// <summary>
        /// GetSubJobUnits returns this same list, so children added through the returned collection
        /// are the ones UpdateResult checks.
        /// </summary>
        protected List<JobUnit> _subjobUnits;
        protected List<object> _arguments;
        /// <summary>
        /// Set by subclasses inside DoInternWork; stays null if that never happens or it throws
        /// first.
        /// </summary>
        protected object _result;
        /// <summary>
        /// Short text per error (exception messages), kept in step with the full exception text in
        /// _detailedMessages.
        /// </summary>
        protected StringBuilder _messages;
        protected StringBuilder _detailedMessages;
        protected string _name;
        protected string _description;
        private bool _finished;

        protected abstract void DoInternWork();

        protected JobUnit()
        {
            _subjobUnits = new List<JobUnit>();
            _arguments = new List<object>();
            _result = null;
            _messages = new StringBuilder();
            _detailedMessages = new StringBuilder();
            _name = string.Empty;
            _description = string.Empty;
            _finished = false;
        }

        public string Name => _name;

        public string Description => _description;

        public object Result => _result;

        public bool Finished => _finished;

        public string Messages => this._messages.ToString();

        public string DetailedMessages => this._detailedMessages.ToString();

        public bool DoWork()
        {
            bool flag;
            try
            {
                this.DoInternWork();
                // Finished only if there are no children; with two sub-units, Finished is false
                // until UpdateResult confirms both.
                this._finished = this._subjobUnits.Count == 0;
                flag = true;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception exception = ex;
                // Message and full exception text are appended, so repeated failing runs
                // accumulate lines.
                this._messages.AppendLine(exception.Message);
                this._detailedMessages.AppendLine(exception.ToString());
                this._finished = false;
                flag = false;
                ProjectData.ClearProjectError();
            }
            return flag;
        }

        public virtual ICollection<JobUnit> GetSubJobUnits()
        {
            return (ICollection<JobUnit>)this._subjobUnits;
        }

        public virtual void UpdateResult()
        {
            this._finished = true;
            // With no children the loop never runs and the unit counts as finished.
            foreach (JobUnit jobUnit in this._subjobUnits)
            {
                if (!jobUnit.Finished)
                    this._finished = false;
                // Each call appends again, so calling UpdateResult twice duplicates the child
                // messages.
                if (!string.IsNullOrWhiteSpace(jobUnit.Messages))
                {
                    this._messages.AppendLine(jobUnit.Messages);
                    this._detailedMessages.AppendLine(jobUnit.DetailedMessages);
                }
            }
        }
    }
}
