/*
 * Model interface with creation date and sheet number as strings, each labelled through
 * DisplayName.
 */
using System.ComponentModel;

namespace BarcodePrinter.Views
{
    public interface IModel
    {
        [DisplayName("Date Created")]
        string DateCreated { get; set; }
        [DisplayName("Sheet No.")]
        string SheetNo { get; set; }
    }
}
