/*
 * Checks the gauge design-time parts without an IDE: the radial designer's verb list and two
 * drop-down type editors. The nested PropertyGrid fake acts as the editing context, the service
 * provider and the editor service at once. EditValue gets the editor service through GetService
 * and calls DropDownControl. There the fake records the offered entries and the entry selected on
 * arrival, then selects the entry named by Pick. Each editor test sets Pick before EditValue and
 * reads Offered and Preselected afterwards.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Linq;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using C1.Win.C1Gauge;
using C1.Win.C1Gauge.Design;
using Xunit;

public class GaugeDesignTests
{
    // Stands for the property grid: hands out the editor service and picks an entry in the
    // drop-down list the editor shows.
    private class PropertyGrid : IServiceProvider, ITypeDescriptorContext, IWindowsFormsEditorService
    {
        /// <summary>
        /// Returned as the context's Instance. The shape-name test passes a clipping here and
        /// expects the face shapes of its gauge back.
        /// </summary>
        public object Edited;
        /// <summary>
        /// Text of the entry to select. A text that is not offered gives -1 from Array.IndexOf,
        /// which leaves the list with no selection.
        /// </summary>
        public string Pick;
        public string[] Offered;
        /// <summary>
        /// The entry already selected when the list was dropped down, which shows the current value
        /// the editor preselected.
        /// </summary>
        public object Preselected;

        /// <summary>
        /// Only the editor service is handed out; any other service request gets null.
        /// </summary>
        public object GetService(Type t) { return t == typeof(IWindowsFormsEditorService) ? this : null; }
        public IContainer Container { get { return null; } }
        public object Instance { get { return Edited; } }
        public PropertyDescriptor PropertyDescriptor { get { return null; } }
        public bool OnComponentChanging() { return true; }
        public void OnComponentChanged() { }
        public void CloseDropDown() { }
        public DialogResult ShowDialog(Form dialog) { return DialogResult.Cancel; }

        public void DropDownControl(Control control)
        {
            // The cast expects the editors to drop down a ListBox; any other control throws
            // InvalidCastException here.
            ListBox lb = (ListBox)control;
            Offered = lb.Items.Cast<object>().Select(o => o.ToString()).ToArray();
            Preselected = lb.SelectedItem;
            // Setting the index here stands in for the user's click. CloseDropDown does nothing,
            // so the editor reads the selection once this call returns.
            lb.SelectedIndex = Array.IndexOf(Offered, Pick);
        }
    }

    [Fact]
    public void RadialDesignerOffersItsVerbs()
    {
        RadialGaugeDesigner designer = new RadialGaugeDesigner();
        designer.Initialize(new C1GaugeBase());
        // Order matters: Verbs[0] below is taken to be the item editor entry.
        Assert.Equal(new[] { "Launch Item Editor", "Edit Decorators", "Edit Face Shapes", "Edit Cover Shapes", "Edit Pointers", "Load From Template", "Save To XML File", "Load Appearance", "Save Appearance" },
            designer.Verbs.Cast<DesignerVerb>().Select(v => v.Text).ToArray());
        // The item editor is offered only once the owner reports an element under the mouse.
        Assert.False(designer.Verbs[0].Enabled);
    }

    [Fact]
    public void ShapeNameEditorOffersTheGaugeShapesAndReturnsThePick()
    {
        C1GaugeBase gauge = new C1GaugeBase();
        // Two face shapes and one cover shape. Only the face shapes are expected in the list,
        // although the clipping sits on the cover shape.
        gauge.FaceShapes.Add(new C1GaugeCaption { Name = "Face" });
        gauge.FaceShapes.Add(new C1GaugeImage { Name = "Logo" });
        C1GaugeCaption cover = new C1GaugeCaption { Name = "Glass" };
        gauge.CoverShapes.Add(cover);
        C1GaugeClipping clipping = new C1GaugeClipping();
        cover.Clippings.Add(clipping);

        PropertyGrid grid = new PropertyGrid { Edited = clipping, Pick = "Logo" };
        // One fake serves as both context and provider. "Face" is the current value and should
        // come up preselected.
        object result = new GaugeShapeNameEditor().EditValue(grid, grid, "Face");

        Assert.Equal(new[] { "Face", "Logo" }, grid.Offered);
        Assert.Equal("Face", grid.Preselected);
        Assert.Equal("Logo", result);

        // Nothing picked: the value stays.
        grid.Pick = "none";
        Assert.Equal("Face", new GaugeShapeNameEditor().EditValue(grid, grid, "Face"));
    }

    [Fact]
    public void HatchStyleEditorReturnsThePickedStyle()
    {
        PropertyGrid grid = new PropertyGrid { Pick = "Cross" };
        // Percent50 is the current value. The fake compares entries as text, so the enum is
        // preselected by its name, and the pick "Cross" comes back as the enum value.
        object result = new HatchStyleEditor().EditValue(grid, grid, C1GaugeHatchStyle.Percent50);

        Assert.Equal("Percent50", grid.Preselected);
        Assert.Equal(C1GaugeHatchStyle.Cross, result);
    }
}
