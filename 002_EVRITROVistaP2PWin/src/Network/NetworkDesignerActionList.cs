/*
 * Supplies the designer smart-tag panel for a NetworkManager, where the Chat, File, Picture, Audio
 * and Video controls it talks to can be picked and the manager docked or shown.
 * GetSortedActionItems builds the panel entries; each property entry is bound by name to a public
 * property of this class, whose getter reads the NetworkManager and whose setter passes the value
 * to SetProperty. SetProperty writes through the component's PropertyDescriptor, so edits reach
 * the component through the component model.
 */
using System.ComponentModel.Design;
using System.ComponentModel;
using System.Reflection;
using System.Windows.Forms;
using EVRITRO.VistaP2P.Win.Chat;
using EVRITRO.VistaP2P.Win.File;
using EVRITRO.VistaP2P.Win.Picture;
using EVRITRO.VistaP2P.Win.Media;

namespace EVRITRO.VistaP2P.Win.Network
{
    public class NetworkDesignerActionList :DesignerActionList
    {
        public NetworkDesignerActionList(System.ComponentModel.IComponent component)
            : base(component)
        {
            // With AutoShow set, the designer opens this panel by itself when the list is created,
            // so the control links can be set right after dropping the manager.
            this.AutoShow = true;
        }

        /// <summary>
        /// Rebuilt each time the panel is shown. Category and description texts are read by
        /// reflection from the NetworkManager's own properties, so the panel groups and explains
        /// them as the Properties window does.
        /// </summary>
        public override DesignerActionItemCollection GetSortedActionItems()
        {
            DesignerActionItemCollection dac = new DesignerActionItemCollection();
            dac.Add(new DesignerActionHeaderItem("P2P Controls"));
            dac.Add(new DesignerActionTextItem("Properties that connect the NetworkManager to the other Peer2Peer Controls.", "Design"));
            // The last argument also lists ToggleDockStyle as a designer verb in the context menu.
            // Its label is taken from GetDockStyleText when the list is built.
            dac.Add(new DesignerActionMethodItem(this, "ToggleDockStyle", GetDockStyleText(), "Design", "Dock or undock this control in it's parent container.", true));
            // The first string of each property item must match a public property of this class by
            // name, or the panel cannot bind it.
            dac.Add(new DesignerActionPropertyItem(
                         "Visible",
                         "Visible", GetCategory(NetworkControl, "Visible"),
                         GetDescription(NetworkControl, "Visible")));
            dac.Add(new DesignerActionPropertyItem(
                         "Audio",
                         "Audio Control", GetCategory(NetworkControl, "Audio"),
                         GetDescription(NetworkControl, "Audio")));
            dac.Add(new DesignerActionPropertyItem(
                         "Chat",
                         "Chat Control", GetCategory(NetworkControl, "Chat"),
                         GetDescription(NetworkControl, "Chat")));
            dac.Add(new DesignerActionPropertyItem(
                         "File",
                         "File Control", GetCategory(NetworkControl, "File"),
                         GetDescription(NetworkControl, "File")));
            dac.Add(new DesignerActionPropertyItem(
                         "Picture",
                         "Picture Control", GetCategory(NetworkControl, "Picture"),
                         GetDescription(NetworkControl, "Picture")));
            dac.Add(new DesignerActionPropertyItem(
                         "Video",
                         "Video Control", GetCategory(NetworkControl, "Video"),
                         GetDescription(NetworkControl, "Video")));

            return dac;
        }
        public ChatControl Chat
        {
            get { return NetworkControl.Chat; }
            set { SetProperty("Chat", value); }
        }
        public FileControl File
        {
            get { return NetworkControl.File; }
            set { SetProperty("File", value); }
        }
        public PictureControl Picture
        {
            get { return NetworkControl.Picture; }
            set { SetProperty("Picture", value); }
        }
        public MediaControl Audio
        {
            get { return NetworkControl.Audio; }
            set { SetProperty("Audio", value); }
        }
        public MediaControl Video
        {
            get { return NetworkControl.Video; }
            set { SetProperty("Video", value); }
        }
        /// <summary>
        /// Bound to ShadowVisible, not Control.Visible, so a value set here goes to the component's
        /// ShadowVisible property.
        /// </summary>
        public bool Visible
        {
            get
            {
                return this.NetworkControl.ShadowVisible;
            }
            set
            {
                SetProperty("ShadowVisible", value);
            }
        }
        /// <summary>
        /// Only Fill counts as docked: Fill becomes None, and any other style, such as Left,
        /// becomes Fill.
        /// </summary>
        public void ToggleDockStyle()
        {
            if (NetworkControl.Dock != DockStyle.Fill)
            {
                SetProperty("Dock", DockStyle.Fill);
            }
            else
            {
                SetProperty("Dock", DockStyle.None);
            }
        }
        private string GetDockStyleText()
        {
            if (NetworkControl.Dock == DockStyle.Fill)
            {
                return "Undock in parent container";
            }
            else
            {
                return "Dock in parent container";
            }
        }
        /// <summary>
        /// Null when the component is not a NetworkManager, since the cast uses as.
        /// </summary>
        private NetworkManager NetworkControl
        {
            get
            {
                return (Component as NetworkManager);
            }
        }
        /// <summary>
        /// The name must match a property of NetworkManager, since the descriptor is looked up by
        /// that name.
        /// </summary>
        private void SetProperty(string propertyName, object value)
        {
            PropertyDescriptor property =
                TypeDescriptor.GetProperties(NetworkControl)[propertyName];
            property.SetValue(NetworkControl, value);
        }
        /// <summary>
        /// Takes the first CategoryAttribute declared directly on the property, not inherited ones,
        /// found on the component's runtime type.
        /// </summary>
        private static string GetCategory(object source, string propertyName)
        {
            PropertyInfo prop = source.GetType().GetProperty(propertyName);
            CategoryAttribute catattr = (prop.GetCustomAttributes(typeof(System.ComponentModel.CategoryAttribute), false)[0]) as CategoryAttribute;
            if (catattr == null) return null;
            return catattr.Category;
        }
        private static string GetDescription(object source, string propertyName)
        {
            PropertyInfo prop = source.GetType().GetProperty(propertyName);
            // Null where the property has no Description: under Mono, Control.Visible carries a
            // Category but no Description attribute.
            DescriptionAttribute descattr = System.Attribute.GetCustomAttribute(prop, typeof(System.ComponentModel.DescriptionAttribute), false) as DescriptionAttribute;
            if (descattr == null) return null;
            return descattr.Description;
        }
    }
}
