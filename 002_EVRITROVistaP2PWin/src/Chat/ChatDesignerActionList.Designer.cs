using System.ComponentModel;
using System.ComponentModel.Design;
using System.Reflection;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Windows;

namespace EVRITRO.VistaP2P.Win.Chat
{
public class ChatDesignerActionList :
    System.ComponentModel.Design.DesignerActionList
{
    public ChatDesignerActionList(System.ComponentModel.IComponent component)
        : base(component)
    {
    }

    public override DesignerActionItemCollection GetSortedActionItems()
    {
        DesignerActionItemCollection dac = new DesignerActionItemCollection();
        dac.Add(new DesignerActionHeaderItem("P2P Controls"));
        dac.Add(new DesignerActionTextItem("Properties that affect which control the Chat Control uses.", "Design"));
        dac.Add(new DesignerActionMethodItem(this, "ToggleDockStyle", GetDockStyleText(), "Design", "Dock or undock this control in it's parent container.", true));
        dac.Add(new DesignerActionPropertyItem(
                     "Visible",
                     "Visible", GetCategory(ChatControl, "Visible"),
                 GetDescription(ChatControl, "Visible")));
        dac.Add(new DesignerActionPropertyItem(
                     "MessageLog",
                     "Message Log", GetCategory(ChatControl, "MessageLog"),
                     GetDescription(ChatControl, "MessageLog")));
        dac.Add(new DesignerActionPropertyItem(
                     "NewMessage",
                     "New Message", GetCategory(ChatControl, "NewMessage"),
                     GetDescription(ChatControl, "NewMessage")));
        dac.Add(new DesignerActionPropertyItem(
                     "SendMessage",
                     "Send Message Button", GetCategory(ChatControl, "SendMessage"),
                     GetDescription(ChatControl, "SendMessage")));

        return dac;
    }

    // These three properties are bound to the DesignerActionPropertyItems,
    // previously defined.
    public System.Windows.Forms.TextBox NewMessage
    {
        get
        {
            return ChatControl.NewMessage;
        }
        set
        {
            SetProperty("NewMessage", value);
        }
    }

    public System.Windows.Forms.TextBox MessageLog
    {
        get
        {
            return ChatControl.MessageLog;
        }
        set
        {
            SetProperty("MessageLog", value);
        }
    }

    public System.Windows.Forms.Button SendMessage
    {
        get
        {
            return ChatControl.SendMessage;
        }
        set
        {
            SetProperty("SendMessage", value);
        }
    }

    public void ToggleDockStyle()
    {
        if (ChatControl.Dock != DockStyle.Fill)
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
        if (ChatControl.Dock == DockStyle.Fill)
        {
            return "Undock in parent container";
        }
        else
        {
            return "Dock in parent container";
        }
    }

    public bool Visible
    {
        get
        {
            return this.ChatControl.ShadowVisible;
        }
        set
        {
            SetProperty("ShadowVisible", value);
        }
    }

    private ChatControl ChatControl
    {
        get
        {
            return (Component as ChatControl);
        }
    }

    /// <summary>
    /// A utility function called by the properties
    /// that sets a property value on the component.
    /// If there is an enclosing designer, the change
    /// is processed through the designer, allowing
    /// for Undo support.
    /// </summary>
    private void SetProperty(string propertyName, object value)
    {
        PropertyDescriptor property =
            TypeDescriptor.GetProperties(ChatControl)[propertyName];
        property.SetValue(ChatControl, value);
    }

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
        // Null where the property has no Description: under Mono, Control.Visible has none.
        DescriptionAttribute descattr = System.Attribute.GetCustomAttribute(prop, typeof(System.ComponentModel.DescriptionAttribute), false) as DescriptionAttribute;
        if (descattr == null) return null;
        return descattr.Description;
    }
}
}
