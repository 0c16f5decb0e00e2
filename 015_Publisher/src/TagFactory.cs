/*
 * Builds a fixed catalogue of tag groups for a workshop item and decides which groups apply to a
 * given item type. TagFactory yields each TagGroup with its list of Tag entries. Callers read the
 * catalogue through GetGroups. They then call IsApplicable on each group to filter by
 * ArmaWorkshopItemType. A group built with no item types applies to every type.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Publisher
{
	/// <summary>
	/// All three values are set once in a constructor and can't be changed afterwards, because the
	/// setters are private.
	/// </summary>
	public class Tag : ITag
	{
		#region Implementation of ITag

		public string Name { get; private set; }

		public string DisplayName { get; private set; }

		public string Description { get; private set; }

		public Tag(string name, string displayName, string description)
		{
			Name = name;
			DisplayName = displayName;
			Description = description;
		}

		/// <summary>
		/// Uses the name as the display name too, so new Tag("Boat", "") gives Name and DisplayName
		/// both "Boat".
		/// </summary>
		public Tag(string name, string description) : this(name, name, description)
		{
		}

		#endregion
	}

	public static class TagFactory
	{
		/// <summary>
		/// Each enumeration of the result runs CreateGroups again, so every pass builds new
		/// TagGroup and Tag objects, and instances from two passes are never the same references.
		/// </summary>
		public static IEnumerable<ITagGroup> GetGroups()
		{
			return Groups;
		}

		/// <summary>
		/// Groups come out in the order they are yielded here, and consumers enumerating the result
		/// see that order.
		/// </summary>
		private static IEnumerable<ITagGroup> CreateGroups()
		{
			yield return new TagGroup("Mod Type", ArmaWorkshopItemType.Mod)
			{
				Tags = new List<ITag>
				{
					new Tag("Animation",  ""),
					new Tag("Boat",  ""),
					new Tag("Character",  ""),
					new Tag("Editor Extension", ""),
					new Tag("Equipment", ""),
					new Tag("Helicopter", ""),
					new Tag("Mechanics", ""),
					new Tag("Plane", ""),
					new Tag("Sound", ""),
					new Tag("Structure", ""),
					new Tag("Terrain", ""),
					new Tag("Tracked", ""),
					new Tag("Weapon", ""),
					new Tag("Wheeled", ""),
				}
			};
			yield return new TagGroup("Mod Target", ArmaWorkshopItemType.Mod)
			{
				Tags = new List<ITag>
				{
					new Tag("Server", "Server-side mod", ""),
				}
			};

			yield return new TagGroup(
				"Scenario Gameplay", 
				ArmaWorkshopItemType.Scenario, 
				ArmaWorkshopItemType.Campaign)
			{
				Tags = new List<ITag>
				{
					new Tag("Singleplayer", ""),
					new Tag("Multiplayer", ""),
					new Tag("Coop", ""),
					new Tag("Persistent", ""),
					new Tag("PvP", ""),
					new Tag("FiringDrill", "Firing Drill", ""),
					new Tag("TimeTrial", "Time Trial", ""),
					new Tag("Zeus", ""),
				}
			};
			yield return new TagGroup(
				"Scenario Type",
				ArmaWorkshopItemType.Scenario,
				ArmaWorkshopItemType.Campaign)
			{
				Tags = new List<ITag>
				{
					new Tag("Air", ""),
					new Tag("Infantry", ""),
					new Tag("Vehicles", ""),
					new Tag("Water", ""),
				}
			};
			yield return new TagGroup(
				"Scenario Map",
				ArmaWorkshopItemType.Scenario,
				ArmaWorkshopItemType.Campaign)
			{
				Tags = new List<ITag>
				{
					new Tag("Altis", ""),
					new Tag("Malden 2035", ""),
					new Tag("Stratis", ""),
					new Tag("Tanoa", ""),
					new Tag("Livonia", ""),
					new Tag("Weferlingen", ""),
					new Tag("Weferlingen (Winter)", ""),
					new Tag("Cam Lao Nam", ""),
					new Tag("Khe Sanh", ""),
					new Tag("Gabreta", ""),
					new Tag("Sefrou-Ramal", ""),
					new Tag("Normandy", ""),
					new Tag("Mortain", ""),
					new Tag("VR", ""),
					new Tag("OtherMap", "Other Map", ""),
				}
			};
			
			// No item types are passed here, so ApplicableForItemTypes is empty and IsApplicable
			// returns true for every item type.
			yield return new TagGroup("Required DLC")
			{
				Tags = new List<ITag>
				{
					new Tag("KartsDLC", "Karts DLC", ""),
					new Tag("HelicoptersDLC", "Helicopters DLC", ""),
					new Tag("MarksmenDLC", "Marksmen DLC", ""),
					new Tag("Apex", "Apex Expansion", ""),
					new Tag("Jets", "Jets DLC", ""),
					new Tag("Malden", "Malden DLC", ""),
					new Tag("Laws of War", "Laws of War DLC", ""),
					new Tag("Tanks", "Tanks DLC", ""),
					new Tag("Contact", "Contact Expansion", ""),
					new Tag("Contact (Platform)", "Contact (Platform)", ""),
					new Tag("Global Mobilization", "Global Mobilization DLC", ""),
					new Tag("S.O.G. Prairie Fire", "S.O.G. Prairie Fire DLC", ""),
					new Tag("CSLA Iron Curtain", "CSLA Iron Curtain DLC", ""),
					new Tag("Western Sahara", "Western Sahara DLC", ""),
					new Tag("Spearhead 1944", "Spearhead 1944 DLC", ""),
					new Tag("Reaction Forces", "Reaction Forces DLC", ""),
					new Tag("Expeditionary Forces", "Expeditionary Forces DLC", ""),
				}
			};
		}

		/// <summary>
		/// Holds the lazy iterator from CreateGroups, not a built list; nothing runs until the
		/// sequence is enumerated.
		/// </summary>
		private static readonly IEnumerable<ITagGroup> Groups = CreateGroups();
	}

	public class TagGroup : ITagGroup
	{
		/// <summary>
		/// With params, omitting the item types gives an empty array, which IsApplicable treats as
		/// applying to all types.
		/// </summary>
		public TagGroup(string name, params ArmaWorkshopItemType[] itemTypes)
		{
			GroupName = name;
			ApplicableForItemTypes = itemTypes;
		}

		#region Implementation of ITagGroup

		public string GroupName { get; set; }

		public IEnumerable<ArmaWorkshopItemType> ApplicableForItemTypes { get; internal set; }

		/// <summary>
		/// The internal setter lets TagFactory fill this through an object initializer; a group
		/// created without one has Tags left null.
		/// </summary>
		public IEnumerable<ITag> Tags { get; internal set; }

		/// <summary>
		/// For example, "Scenario Map" holds Scenario and Campaign, so Mod returns false and
		/// Campaign returns true, while an empty list short-circuits to true.
		/// </summary>
		public bool IsApplicable(ArmaWorkshopItemType itemType)
		{
			return !ApplicableForItemTypes.Any() || ApplicableForItemTypes.Contains(itemType);
		}

		#endregion
	}
}
