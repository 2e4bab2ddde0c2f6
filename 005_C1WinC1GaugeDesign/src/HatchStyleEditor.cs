using C1.Util.Localization;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Drawing.Drawing2D;

namespace C1.Win.C1Gauge.Design
{
	/// <summary>
	/// Provides an editor for editing hatch styles (<see cref="C1GaugeHatchStyle"/>).
	/// </summary>
	public class HatchStyleEditor : UITypeEditor
	{
		// ** fields
		private IWindowsFormsEditorService _srv;
		private ListBox _lb;
		private bool _canceled;
		private static StringFormat _sf;
		/// <summary>
		/// Enum values are cached in declaration order so that list index i matches the i-th name
		/// from Enum.GetNames, which fills the list in the same order.
		/// </summary>
		private static Array _values;

		static HatchStyleEditor()
		{
			// The shared format is cloned so changing alignment and wrapping does not alter the
			// global GenericDefault instance.
			_sf = (StringFormat)StringFormat.GenericDefault.Clone();
			_sf.LineAlignment = StringAlignment.Center;
			_sf.FormatFlags |= StringFormatFlags.NoWrap;

			// cache enum values
			_values = Enum.GetValues(typeof(C1GaugeHatchStyle));
		}

		// ** ctor

		/// <summary>
		/// Initializes a new instance of the <see cref="HatchStyleEditor"/> class.
		/// </summary>
		public HatchStyleEditor()
		{
			// One list box is created per editor and reused on every edit; the selection is reset
			// in EditValue each time.
			_lb = new MyListBox(this);
			_lb.BorderStyle = BorderStyle.None;
			_lb.IntegralHeight = false;
			_lb.ItemHeight = 18;
			_lb.DrawMode = DrawMode.OwnerDrawFixed;
			_lb.DrawItem += new DrawItemEventHandler(OnDrawItem);
			_lb.MouseClick += new MouseEventHandler(OnMouseClick);
			string[] names = Enum.GetNames(typeof(C1GaugeHatchStyle));
			ListBox.ObjectCollection items = _lb.Items;
			for (int i = 0; i < names.Length; i++)
			{
				items.Add(names[i]);
			}
		}

		internal void SetCancel()
		{
			_canceled = true;
		}

		// ** event handlers

		private void OnDrawItem(object sender, DrawItemEventArgs e)
		{
			e.DrawBackground();
			ListBox.ObjectCollection items = _lb.Items;
			if (e.Index >= 0 && e.Index < items.Count)
			{
				Rectangle rc1 = e.Bounds;
				Rectangle rc2 = rc1;
				// The first 20 pixels show a hatch swatch, inset by 1 on each side, and the name
				// is drawn in the rest of the row.
				rc1.Width = 20;
				rc1.Inflate(-1, -1);
				rc2.X += 20;
				rc2.Width -= 20;
				C1GaugeHatchStyle hatchStyle = (C1GaugeHatchStyle)_values.GetValue(e.Index);
				// Casting assumes C1GaugeHatchStyle values equal the matching HatchStyle values.
				Brush brush = new HatchBrush((HatchStyle)hatchStyle, e.ForeColor, e.BackColor);
				e.Graphics.FillRectangle(brush, rc1);
				brush.Dispose();

				brush = SystemBrushes.WindowText;
				// Selected rows use a highlight background, so the text switches to the window
				// color to stay readable.
				if ((e.State & DrawItemState.Selected) == DrawItemState.Selected)
				{
					brush = SystemBrushes.Window;
				}
				e.Graphics.DrawString((string)items[e.Index], e.Font, brush, rc2, _sf);
			}
		}

		private void OnMouseClick(object sender, MouseEventArgs e)
		{
			// Only a click on an actual item closes the drop-down; clicks on empty space below the
			// items are ignored.
			if (((ListBox)sender).IndexFromPoint(e.X, e.Y) != -1)
			{
				_srv.CloseDropDown();
			}
		}

		/// <summary>
		/// Gets the editing style of the <see cref="EditValue(ITypeDescriptorContext, IServiceProvider, object)"/> method.
		/// </summary>
		/// <param name="ctx">An <see cref="ITypeDescriptorContext"/> that can be used to gain additional context information.</param>
		/// <returns>A <see cref="UITypeEditorEditStyle"/> value that indicates the style of editor used by 
		/// the <see cref="EditValue(ITypeDescriptorContext, IServiceProvider, object)"/> method.</returns>
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext ctx)
		{
			return UITypeEditorEditStyle.DropDown;
		}

		/// <summary>
		/// Gets a value indicating whether the editor supports painting a representation of a property's value.
		/// </summary>
		/// <param name="context">An <see cref="ITypeDescriptorContext"/> that can be used to gain additional context information.</param>
		/// <returns>True if the editor supports painting a representation of a property's value; otherwise false.</returns>
		public override bool GetPaintValueSupported(ITypeDescriptorContext context)
		{
			return true;
		}

		/// <summary>
		/// Gets a value indicating whether the drop-down editor should be resizable by the user.
		/// </summary>
		public override bool IsDropDownResizable
		{
			get
			{
				return true;
			}
		}

		/// <summary>
		/// Paints a representative value of the <see cref="C1GaugeHatchStyle"/> to the given Graphics.
		/// </summary>
		/// <param name="e">A <see cref="PaintValueEventArgs"/> that indicates what to paint and where to paint it.</param>
		public override void PaintValue(PaintValueEventArgs e)
		{
			Brush brush = new HatchBrush((HatchStyle)(C1GaugeHatchStyle)e.Value, SystemColors.WindowText, SystemColors.Window);
			e.Graphics.FillRectangle(brush, e.Bounds);
			brush.Dispose();
		}

		/// <summary>
		/// Edits the specified value.
		/// </summary>
		/// <param name="context">An <see cref="ITypeDescriptorContext"/> that can be used to gain additional context information.</param>
		/// <param name="provider">An <see cref="IServiceProvider"/> that this editor can use to obtain services.</param>
		/// <param name="value">The object to edit.</param>
		/// <returns>An edited value.</returns>
		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			_srv = null;
			if (context != null && provider != null)
			{
				_srv = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));
			}
			if (_srv != null)
			{
				_lb.SelectedIndex = -1;
				// The value is matched with Equals on the boxed enum, so a value outside the enum
				// leaves nothing selected.
				int count = _values.GetLength(0);
				for (int i = 0; i < count; i++)
				{
					if (_values.GetValue(i).Equals(value))
					{
						_lb.SelectedIndex = i;
						break;
					}
				}
				// The drop-down shows at most 10 rows before scrolling; the extra 4 pixels give
				// room for the border, e.g. 10 rows of 18 give 184.
				if (count > 10)
				{
					count = 10;
				}
				_lb.Height = count * _lb.ItemHeight + 4;
				_canceled = false;
				_srv.DropDownControl(_lb);
				count = _lb.SelectedIndex;
				// Escape sets _canceled while the drop-down is open, and then the original value
				// is returned even when an item is highlighted.
				if (!_canceled && count >= 0)
				{
					value = _values.GetValue(count);
				}
				// The service is cleared so a stray click after the edit does not use a stale
				// service.
				_srv = null;
			}
			return value;
		}

		// ** a ListBox that reacts on Escape

		private class MyListBox : ListBox
		{
			private HatchStyleEditor _editor;

			internal MyListBox(HatchStyleEditor editor)
			{
				_editor = editor;
			}

			/// <summary>
			/// Escape is treated as cancel here, where the key is seen first, but the base result
			/// is still returned so the normal handling goes on.
			/// </summary>
			protected override bool IsInputKey(Keys keyData)
			{
				if (keyData == Keys.Escape)
				{
					_editor.SetCancel();
				}
				return base.IsInputKey(keyData);
			}
		}
	}
}
