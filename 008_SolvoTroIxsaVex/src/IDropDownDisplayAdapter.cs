/*
 * Exposes a Control as Adaptee with color, text, drop-down flag and change event.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

public interface IDropDownDisplayAdapter{
  Color Color { get; set; }
  string Text { get; set; }
  bool HasDropDownAppearance { get; set; } 
  event EventHandler DropDownAppearanceChanged;

  Control Adaptee { get; }
}
