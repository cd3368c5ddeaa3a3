// Stand-in for the host application's add-in interfaces (namespace SAS.Shared.AddIns). The real
// host is not available here; these declarations carry only the members the tasks use.
using System;
using System.Windows.Forms;

namespace SAS.Shared.AddIns
{
    public enum ShowType { Default, AddIn, SASTask, Analysis, Wizard, Dual, Modal, ShowModal, Editor }

    /// <summary>RunNow means the settings were accepted and the task should run at once.</summary>
    public enum ShowResult { OK, Cancel, RunNow, Canceled = Cancel, strOK = OK, strCancel = Cancel }

    public enum OutputData { None, Ready, Unknown, Html }

    public enum ErrorType { None }

    public enum LibraryType { spdLibInput, WorkToBeWritableLibRef, UserVisibleOnly }

    public enum ServerAccessMode { spdAccessInput, ConnectedServerOnly }

    public enum DataSelectionMode { spdSingleTableSelection, DataEXOnly }

    public enum VariableGroup { Character, Numeric }

    public class AddInException : Exception
    {
        public AddInException(string message, ErrorType type) : base(message)
        {
            Type = type;
        }

        public ErrorType Type { get; private set; }
    }

    public interface ISASTaskDescription
    {
        string AddInName { get; }
        string AddInDescription { get; }
        string TaskName { get; }
        string Validation { get; }
        string TaskCategory { get; }
        string IconAssembly { get; }
        string Clsid { get; }
        ShowType TaskType { get; }
        bool RequiresData { get; }
        string IconName { get; }
        int MinorVersion { get; }
        int MajorVersion { get; }
        int NumericColsRequired { get; }
        string TaskDescription { get; }
        bool GeneratesSasCode { get; }
        string FriendlyName { get; }
        string ProcsUsed { get; }
        string WhatIsDescription { get; }
        string ProductsOptional { get; }
        string ProductsRequired { get; }
        bool StandardCategory { get; }
        bool GeneratesListOutput { get; }
    }

    public interface ISASTaskAddIn : ISASTaskDescription
    {
        bool VisibleInManager { get; }
        bool Connect(ISASTaskConsumer Consumer);
        void Disconnect();
        string Language { set; }
        int Languages(out string[] Items);
        bool Initialize();
        string Label { get; set; }
        string SasCode { get; }
        ShowResult Show(IWin32Window Owner);
        string RunLog { get; }
        string XmlState { get; set; }
        void Terminate();
        OutputData OutputDataInfo(int Index, out string Source, out string Label);
        int OutputDataCount { get; }
    }

    public interface ISASTask : ISASTaskAddIn
    {
    }

    public interface ISASTaskSubmit
    {
        void SubmitCode(string code, string server, bool wait);
    }

    public interface ISASTaskConsumer
    {
        ISASTaskData ActiveData { get; }
        string AssignedServer { get; set; }
        int Servers(out string[] names);
        int Libraries(string server, out string[] names);
        object Workspace(string server);
        ISASTaskSubmit Submit { get; }
    }

    public interface ISASTaskConsumer2 : ISASTaskConsumer
    {
        ISASTaskData[] InputData { get; }
        int Libraries(string server, LibraryType type, out string[] names);
        ISASTaskData[] ShowInputDataSelector(IWin32Window owner, DataSelectionMode selection, ServerAccessMode access,
            string server, string library, string suggestedName, ref string selectedName);
        void AddInputData(ISASTaskData data);
        void RemoveInputData(ISASTaskData data);
    }

    public interface ISASTaskData
    {
        string Server { get; }
        string Library { get; }
        string Member { get; }
        /// <summary>LIB.MEMBER</summary>
        string File { get; }
        ISASTaskDataAccessor Accessor { get; }
    }

    public interface ISASTaskDataAccessor
    {
        void Open();
        void Close();
        int ColumnCount { get; }
        ISASTaskDataColumn ColumnInfoByIndex(int index);
        ISASTaskDataColumn ColumnInfoByName(string name);
    }

    public interface ISASTaskDataColumn
    {
        string Name { get; }
        string Label { get; }
        string Format { get; }
        string Informat { get; }
        int Length { get; }
        VariableGroup Group { get; }
    }
}
