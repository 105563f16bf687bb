/*
 * Checks the smart-tag action lists that the control designers supply inside a real design surface
 * hosting a Form. Components are created through the host so that each one gets its designer.
 * Items are compared by member name for properties and methods and by display name for everything
 * else. The tests cover the item order of the chat and media lists, the dock toggle's effect and
 * text, and setting a link and visibility through the network list.
 */
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Linq;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using EVRITRO.VistaP2P.Win.Chat;
using EVRITRO.VistaP2P.Win.Media;
using EVRITRO.VistaP2P.Win.Network;
using Xunit;

namespace EVRITRO.VistaP2P.Win.Tests
{
    /// <summary>
    /// The smart tags, as a designer host shows and uses them.
    /// </summary>
    public class DesignerTests
    {
        private readonly IDesignerHost host = (IDesignerHost)new DesignSurface(typeof(Form)).GetService(typeof(IDesignerHost));

        private DesignerActionList ActionList(IComponent component)
        {
            // Takes the first action list from the designer that the host created for the
            // component.
            return ((ControlDesigner)host.GetDesigner(component)).ActionLists[0];
        }

        private static string[] Names(DesignerActionList list)
        {
            // Headers and text items have no member name, so their display text is used instead.
            return list.GetSortedActionItems().Cast<DesignerActionItem>().Select(item =>
                item is DesignerActionPropertyItem ? ((DesignerActionPropertyItem)item).MemberName
                : item is DesignerActionMethodItem ? ((DesignerActionMethodItem)item).MemberName : item.DisplayName).ToArray();
        }

        [Fact]
        public void EachDesignerListsItsItems()
        {
            Assert.Equal(new[] { "P2P Controls", "Properties that affect which control the Chat Control uses.", "ToggleDockStyle", "Visible", "MessageLog", "NewMessage", "SendMessage" },
                         Names(ActionList(host.CreateComponent(typeof(ChatControl)))));
            Assert.Equal(new[] { "P2P Controls", "Properties that affect which controls the Media Control uses.", "ToggleDockStyle", "Visible", "SendButton", "LineOne", "LineTwo", "LineThree" },
                         Names(ActionList(host.CreateComponent(typeof(MediaControl)))));
            DesignerActionItemCollection items = ActionList(host.CreateComponent(typeof(NetworkManager))).GetSortedActionItems();
            // Index 8 is the ninth item of the network list, which must be the Video link carrying
            // its property's description.
            Assert.Equal("Video Control", items[8].DisplayName);
            Assert.Equal("The media control that sends and plays video.", items[8].Description);
        }

        [Fact]
        public void ToggleDockStyleDocksAndUndocks()
        {
            ChatControl chat = (ChatControl)host.CreateComponent(typeof(ChatControl));
            DesignerActionList list = ActionList(chat);
            // Index 2 comes after the header and the note, which is where the lists place the
            // toggle.
            DesignerActionMethodItem toggle = (DesignerActionMethodItem)list.GetSortedActionItems()[2];
            // A new control starts undocked, so the item offers to dock it.
            Assert.Equal("Dock in parent container", toggle.DisplayName);
            // Mono's DesignerActionMethodItem.Invoke is not implemented: call the member by its
            // name, as a designer host does.
            list.GetType().GetMethod(toggle.MemberName).Invoke(list, null);
            Assert.Equal(DockStyle.Fill, chat.Dock);
            // The list is rebuilt, so the text now offers to undock.
            Assert.Equal("Undock in parent container", list.GetSortedActionItems()[2].DisplayName);
            list.GetType().GetMethod(toggle.MemberName).Invoke(list, null);
            Assert.Equal(DockStyle.None, chat.Dock);
        }

        [Fact]
        public void ALinkAndVisibleSetThroughTheSmartTagLandOnTheManager()
        {
            NetworkManager manager = (NetworkManager)host.CreateComponent(typeof(NetworkManager));
            ChatControl chat = (ChatControl)host.CreateComponent(typeof(ChatControl));
            DesignerActionList list = ActionList(manager);
            // Sets the values through property descriptors on the action list, as the smart-tag
            // panel does, then checks that they reach the manager.
            TypeDescriptor.GetProperties(list)["Chat"].SetValue(list, chat);
            TypeDescriptor.GetProperties(list)["Visible"].SetValue(list, false);
            Assert.Same(chat, manager.Chat);
            Assert.False(manager.ShadowVisible);
        }
    }
}
