/*
 * Supplies the smart-tag panel for a MediaControl in the designer: a header, a note, a dock
 * toggle, and editors for visibility, the send button and the three metadata labels. Each editor
 * property reads straight from the control and writes through SetProperty, so edits pass through
 * the control's property descriptors. The categories and descriptions of the editors are read from
 * the attributes on the control's own properties.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Reflection;
using System.Windows.Forms;

namespace EVRITRO.VistaP2P.Win.Media
{
    public class MediaDesignerActionList : DesignerActionList
    {
        public MediaDesignerActionList(IComponent component)
            : base(component)
        {
        }

        public override DesignerActionItemCollection GetSortedActionItems()
        {
            // The order of the adds is the order the panel shows, and the designer tests check
            // this exact sequence.
            DesignerActionItemCollection dac = new DesignerActionItemCollection();
            dac.Add(new DesignerActionHeaderItem("P2P Controls"));
            dac.Add(new DesignerActionTextItem("Properties that affect which controls the Media Control uses.", "Design"));
            // The display text is computed on each call, so the next rebuild after a toggle shows
            // the opposite wording; the final true also offers the toggle as a designer verb.
            dac.Add(new DesignerActionMethodItem(this, "ToggleDockStyle", GetDockStyleText(), "Design", "Dock or undock this control in it's parent container.", true));
            // The category and description come from the control's Visible property, while the
            // value itself is kept in ShadowVisible.
            dac.Add(new DesignerActionPropertyItem("Visible", "Visible", GetCategory(MediaControl, "Visible"), GetDescription(MediaControl, "Visible")));
            dac.Add(new DesignerActionPropertyItem("SendButton", "Send Button", GetCategory(MediaControl, "SendButton"), GetDescription(MediaControl, "SendButton")));
            dac.Add(new DesignerActionPropertyItem("LineOne", "Line One", GetCategory(MediaControl, "LineOne"), GetDescription(MediaControl, "LineOne")));
            dac.Add(new DesignerActionPropertyItem("LineTwo", "Line Two", GetCategory(MediaControl, "LineTwo"), GetDescription(MediaControl, "LineTwo")));
            dac.Add(new DesignerActionPropertyItem("LineThree", "Line Three", GetCategory(MediaControl, "LineThree"), GetDescription(MediaControl, "LineThree")));
            return dac;
        }

        public Button SendButton
        {
            get { return MediaControl.SendButton; }
            set { SetProperty("SendButton", value); }
        }

        public Label LineOne
        {
            get { return MediaControl.LineOne; }
            set { SetProperty("LineOne", value); }
        }

        public Label LineTwo
        {
            get { return MediaControl.LineTwo; }
            set { SetProperty("LineTwo", value); }
        }

        public Label LineThree
        {
            get { return MediaControl.LineThree; }
            set { SetProperty("LineThree", value); }
        }

        public bool Visible
        {
            get { return MediaControl.ShadowVisible; }
            // Writes ShadowVisible, which stores the flag and also sets Visible on the control.
            set { SetProperty("ShadowVisible", value); }
        }

        public void ToggleDockStyle()
        {
            // Only Fill counts as docked. Fill becomes None, and any other style, such as Top,
            // becomes Fill.
            SetProperty("Dock", MediaControl.Dock != DockStyle.Fill ? DockStyle.Fill : DockStyle.None);
        }

        private string GetDockStyleText()
        {
            return MediaControl.Dock == DockStyle.Fill ? "Undock in parent container" : "Dock in parent container";
        }

        private MediaControl MediaControl
        {
            // Null when the component is not a MediaControl.
            get { return (Component as MediaControl); }
        }

        /// <summary>
        /// Through the PropertyDescriptor, so the designer hears of the change and can undo it.
        /// </summary>
        private void SetProperty(string propertyName, object value)
        {
            TypeDescriptor.GetProperties(MediaControl)[propertyName].SetValue(MediaControl, value);
        }

        private static string GetCategory(object source, string propertyName)
        {
            PropertyInfo prop = source.GetType().GetProperty(propertyName);
            // Only attributes declared on the property itself are checked, and the first Category
            // attribute found is used.
            CategoryAttribute catattr = (prop.GetCustomAttributes(typeof(CategoryAttribute), false)[0]) as CategoryAttribute;
            if (catattr == null) return null;
            return catattr.Category;
        }

        /// <summary>
        /// Null where the property has no Description, as Control.Visible has none under Mono.
        /// </summary>
        private static string GetDescription(object source, string propertyName)
        {
            PropertyInfo prop = source.GetType().GetProperty(propertyName);
            DescriptionAttribute descattr = Attribute.GetCustomAttribute(prop, typeof(DescriptionAttribute), false) as DescriptionAttribute;
            if (descattr == null) return null;
            return descattr.Description;
        }
    }
}
