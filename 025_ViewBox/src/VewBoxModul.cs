/*
 * Declares the attribute types and interfaces that describe a ViewBox module. The attributes mark
 * classes and properties and only carry data; nothing here reads them. The interfaces describe a
 * data source with read, write and schema queries, the metadata of its fields, and class
 * descriptions that tie read and write views to connected tables. IDatasource extends IViewBox, so
 * every data source also has Guid, Name, Description and Clone.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace ViewBox
{
    
    /// <summary>
    /// With AllowMultiple false a class carries at most one of these, and Inherited false keeps a
    /// subclass from seeing its base class's instance.
    /// </summary>
    [AttributeUsage(AttributeTargets.Class, AllowMultiple = false, Inherited = false)]
    public sealed class ViewBoxAttributes : Attribute
    {
        public string Name;
        public string Description;
    }

    [AttributeUsage(AttributeTargets.Property)]
    public class RequiredAttribute : Attribute
    {
    }

    [AttributeUsage(AttributeTargets.Property)]            
    public class IgnoreSaveAttribute : Attribute
    {
    }

    [AttributeUsage(AttributeTargets.Property)]            
    public class FileAttribute : Attribute
    {
        public enum FileDialog
        {
            Open = 1,
            Save = 2,
            Folder = 3,
            /// <summary>
            /// These two are aliases with the same values as Open and Folder, so
            /// FileDialog.OpenFileDialog == FileDialog.Open is true.
            /// </summary>
            OpenFileDialog = Open,
            SelectPath = Folder
        }

        /// <summary>
        /// These initial values stay in place whenever the constructor gets a null or empty title
        /// or filter; new FileAttribute(FileDialog.Save, "", null) keeps the default title and
        /// filter but uses Save.
        /// </summary>
        private readonly FileDialog _dialog = FileDialog.Open;
        private readonly string _filter = "Alle Dateien (*.*)|*.*";
        private readonly string _title = "Dateiauswahl (*.*)";


        public FileAttribute(FileDialog dialog, string title, string filter)
        {
            _dialog = dialog;
            if (title != null && title.Length > 0)
                _title = title;
            if (filter != null && filter.Length > 0)
                _filter = filter;
        }

        public string Filter => _filter;
        public string Title => _title;
        public FileDialog Dialog => _dialog;
    }

    [AttributeUsage(AttributeTargets.All)]
    public class ListAttribute : Attribute
    {
        private readonly bool _editable;
        private readonly List<string> _list;

        public ListAttribute(bool editable, string[] values)
        {
            _editable = editable;
            // ToList copies the array, so later changes to the caller's array do not reach Values;
            // a null values array throws ArgumentNullException.
            _list = values.ToList();
        }

        public bool Editable => _editable;
        /// <summary>
        /// Returns the stored list itself, so a caller that changes it changes the attribute's
        /// list.
        /// </summary>
        public List<string> Values => _list;
    }

    [AttributeUsage(AttributeTargets.All)]
    public class ListViewsAttribute : Attribute
    {
    }

    [AttributeUsage(AttributeTargets.All)]
    public class ListFieldsAttribute : Attribute
    {
    }

    [AttributeUsage(AttributeTargets.All)]
    public class ListActionsAttribute : Attribute
    {
    }

    [AttributeUsage(AttributeTargets.All)]
    public class ListIconsAttribute : Attribute
    {
    }

    public interface IDatasource : IViewBox
    {
        bool TryConnect(bool errorMsg);
        DataTable Read(string command, bool errorMsg);
        /// <summary>
        /// maxRows, where and order are optional, letting callers pass only the view name.
        /// </summary>
        DataTable Read(string view, ulong maxRows = 0, string @where = "", string order = "");
        void Write(DataTable table, string view, List<string> primary, bool errorMsg);
        int Execute(string command, bool errorMsg = true);
        List<IField> Fields(string view);
        List<string> Views();
        int Count(string view, string @where = "");
        object GetDistinctColumnValues(string view, string column, string where = "");
    }

    public interface IField
    {
        string Name { get; }
        string TypeName { get; }
        Type Type { get; }
        Int64 Size { get; }
        bool ReadOnly { get; }
        bool AllowDbNull { get; }
        string DataTypeName { get; }
    }

    public interface IViewBox
    {
        string Guid { get; set; }
        string Name { get; set; }
        string Description { get; set; }
        IViewBox Clone();
    }

    public interface IViewBoxInfo
    {
        List<IViewBoxInfoClass> Classes { get; set; }
        IDatasource Datasource { get; set; }
    }

    public interface IViewBoxInfoClass
    {
        string Guid { get; set; }
        string Name { get; set; }
        string Description { get; set; }
        string Index { get; set; }
        string Preview { get; set; }
        string ViewRead { get; set; }
        string ViewWrite { get; set; }
        IDatasource Datasource { get; set; }
        List<IViewBoxInfoConnectedClass> ConnectedClasses { get; set; }
    }

    public interface IViewBoxInfoConnectedClass
    {
        string Guid { get; set; }
        string Name { get; set; }
        string TableRead { get; set; }
        string TableWrite { get; set; }
        /// <summary>
        /// Points back to a class description, whose ConnectedClasses list may in turn hold this
        /// object.
        /// </summary>
        IViewBoxInfoClass Class { get; set; }
    }
}
