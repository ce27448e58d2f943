// Does the host's part for the Tables add-in's C# classes: asks MainCommandEnabler whether the command is available
// with no model and with a model file opened with the Revit stand-in, hands a job through ModelessCommand as
// ModelessCommandData, runs it as a JobUnit with one sub-job per category named on the command line, and prints
// what comes back.
using System;
using System.Linq;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Wellalor.Tables.RevitAddin;

static class Program
{
    static int Main(string[] args)
    {
        var path = args.Length > 0 ? args[0] : System.IO.Path.Combine(AppContext.BaseDirectory, "Sample.model.xml");
        var categories = args.Length > 1 ? args.Skip(1).ToArray() : new[] { "OST_Walls", "OST_Doors", "OST_Rooms" };

        // Command availability, as the host asks before enabling the add-in's button
        var uiapp = new UIApplication(new Application());
        var enabler = new MainCommandEnabler();
        Console.WriteLine($"Command available with no model: {enabler.IsCommandAvailable(uiapp, new CategorySet())}");
        var doc = uiapp.OpenAndActivateDocument(path).Document;
        Console.WriteLine($"Command available with {doc.PathName}: {enabler.IsCommandAvailable(uiapp, new CategorySet())}");

        // The UI makes the command; the external event handler takes it and runs its action
        var job = new CountJob(doc, categories);
        var command = new ModelessCommand();
        command.Make(new ModelessCommandData(ModelessCommandType.RunActionWithProgress, (Action)(() => Run(job)), null, false));
        var data = command.Take();
        Console.WriteLine($"Taken: {data.CommandType}, arguments: {string.Join(", ", data.Arguments.Select(a => a?.GetType().Name ?? "null"))}");
        if (data.CommandType == ModelessCommandType.RunActionWithProgress) ((Action)data.Arguments[0])();

        Console.WriteLine($"Job {job.Name} ({job.Description}): finished {job.Finished}");
        foreach (var sub in job.GetSubJobUnits())
            Console.WriteLine($"  {sub.Name}: {sub.Result ?? "no result"} (finished {sub.Finished})");
        if (job.Messages.Length > 0) Console.WriteLine($"Messages: {job.Messages.Trim()}");
        return 0;
    }

    // The job runs first (it makes its sub-jobs), then each sub-job, then the job gathers their state.
    static void Run(JobUnit job)
    {
        job.DoWork();
        foreach (var sub in job.GetSubJobUnits()) sub.DoWork();
        job.UpdateResult();
    }

    // Counts the model's elements (not types) of one category, or, given several, makes one sub-job for each.
    class CountJob : JobUnit
    {
        readonly Document _doc;
        readonly string[] _categories;

        public CountJob(Document doc, params string[] categories)
        {
            _doc = doc;
            _categories = categories;
            _name = string.Join(" ", categories);
            _description = $"elements of {categories.Length} categor{(categories.Length == 1 ? "y" : "ies")} in {System.IO.Path.GetFileName(doc.PathName)}";
        }

        protected override void DoInternWork()
        {
            if (_categories.Length > 1)
            {
                _subjobUnits.AddRange(_categories.Select(c => new CountJob(_doc, c)));
                return;
            }
            var bic = (BuiltInCategory)Enum.Parse(typeof(BuiltInCategory), _categories[0]);
            _result = new FilteredElementCollector(_doc).OfCategory(bic).WhereElementIsNotElementType().Count();
        }
    }
}
