/*
 * Gives idle behaviour to two groups of peds on each call to staticscenario: first the targets
 * array, then the guards array, using native scenario and movement tasks chosen by index, random
 * rolls and nearby objects. A target near center that the player aims at gets a red blip once, and
 * other targets are seated on a spawned prop or given scenarios. Guards run back when far from
 * center, drill with weapons while alert is set, patrol above index 14, or take fixed, seat or
 * random scenarios. This method compares scenariocounter and resets it to 0 but never raises it,
 * and only clears alert.
 */
using GTA;
using GTA.Math;
using GTA.Native;
using System.Drawing;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace targets
{
    public partial class hitman : Script
    {
        /// <summary>
        /// Each call gives every existing target an idle scenario and marks it when aimed at, then
        /// drives each guard by distance, alert state and index. A guard that takes a seat ends only
        /// its own pass.
        /// </summary>
        private void staticscenario(){
            // Targets are visited from index 0 to targetsize - 1, and every branch reads the
            // per-index arrays (targets, bliptargetactive, targetblip, propstring, targetprop) at
            // the same i, so each of those arrays needs at least targetsize entries.
            for (int i = 0; i < targetsize; i++)
            {
                // When scchoice[0] is 0, no target gets a blip or a task on this call, and the
                // same value also keeps guards 0 to 14 out of the scenario branch further down. A
                // slot whose ped no longer exists is skipped.
                if(scchoice[0] != 0 && Entity.Exists(targets[i]))
                {

                    // Marking runs only while marktargets is 0 and the player's current aim target
                    // is this exact ped. The existence check comes first, so an empty aim result
                    // never reaches the comparison.
                    if (marktargets == 0 && Entity.Exists(Game.Player.GetTargetedEntity()) && Game.Player.GetTargetedEntity() == targets[i])
                        {
                            Vector3 playerposition = playerped.Position;
                            // The player, not the target, must be within 150 units of center, and
                            // a hurt or dead target is never marked. Example: a player 160 units
                            // out who aims at a healthy target gets no blip.
                            if (playerposition.DistanceTo(center) < 150f && !targets[i].IsInjured && !targets[i].IsDead)
                            {
                                // Any exception thrown while adding or styling the blip is caught
                                // by the empty catch below, so the scenario handling for this
                                // target still runs on the same call.
                                try
                                {
                                    // bliptargetactive[i] makes the blip a one-time action per
                                    // slot: once it is set, later calls skip AddBlip, so aiming
                                    // again does not stack blips. The flag is set only when the
                                    // blip exists, so a failed add is tried again on the next
                                    // call.
                                    if (!bliptargetactive[i])
                                    {
                                        targetblip[i] = targets[i].AddBlip();
                                        if (targetblip[i].Exists())
                                        {
                                            bliptargetactive[i] = true;
                                        targetblip[i].Scale = 0.75f;
                                        targetblip[i].Color = BlipColor.Red;
                                        }

                                    }
                                }
                                catch { }
                            }


                        }
                    // Target 0 ignores propstring and takes only its own scenario. Prop seating,
                    // the target 1 case, the mission 5 case and the random table below apply only
                    // to indices 1 and up.
                    if (i == 0)
                    {

                        // The scenario is issued only while target 0 is neither running nor in a
                        // scenario, so the one it is in is not restarted on every call.
                        if (!Function.Call<bool>(Hash.IS_PED_RUNNING, targets[i]) && !Function.Call<bool>(Hash.IS_PED_USING_ANY_SCENARIO, targets[i], 2))
                        {
                            // Target 0 starts scenarios[scchoice[1]] where it stands, facing the
                            // fixed targetheading instead of its current heading, so it turns to
                            // the same direction each time the scenario is issued.
                            Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, targets[i], scenarios[scchoice[1]], targets[i].Position.X, targets[i].Position.Y, targets[i].Position.Z, targetheading, 0, false, true);

                        }
                    }
                    else
                    {
                        // A running target at index 1 or above gets nothing this call. This outer
                        // check also covers the prop, target 1, mission 5 and random-table
                        // branches below.
                        if (!Function.Call<bool>(Hash.IS_PED_RUNNING, targets[i]))
                        {
                            // A propstring entry other than the literal string "null" ties this
                            // slot to a prop. Such a target in no scenario is handled here and
                            // never reaches the branches below. One already in a scenario drops
                            // through, and each later branch finds it busy and does nothing.
                            if (propstring[i] != "null" && !Function.Call<bool>(Hash.IS_PED_USING_ANY_SCENARIO, targets[i], 2))
                            {
                                // Only "prop_patio_lounger1" is built and used. Any other
                                // non-"null" propstring reaches the continue below and leaves the
                                // target as it is.
                                if (propstring[i] == "prop_patio_lounger1")
                                {
                                    // The prop is spawned once per slot at the target's position
                                    // and kept in targetprop[i], so later calls reuse it instead
                                    // of spawning another.
                                    if (!Entity.Exists(targetprop[i]))
                                    {
                                        Model prop = new Model(propstring[i]);
                                        // The loop below holds this script in 10 ms waits until
                                        // the model has loaded, so nothing else in this method
                                        // runs until then.
                                        prop.Request();
                                        while (!prop.IsLoaded) Script.Wait(10);
                                        targetprop[i] = World.CreateProp(new Model(propstring[i]), targets[i].Position, false, true);
                                    }
                                    if (Entity.Exists(targetprop[i]))
                                    {
                                        // Collision on the lounger is switched off before the
                                        // target is placed on it.
                                        Function.Call(Hash.SET_ENTITY_COLLISION, targetprop[i], false, false);
                                        // Turning the prop half a turn from the target keeps the
                                        // result within 0 to 360: a heading of 270 gives 90, and a
                                        // heading of 90 gives 270.
                                        if (targets[i].Heading > 180f)
                                        {
                                            targetprop[i].Heading = targets[i].Heading - 180f;
                                        }
                                        else
                                        {
                                            targetprop[i].Heading = targets[i].Heading + 180f;
                                        }
                                        // The seat point is taken in the prop's own frame, 0.2
                                        // units back along its forward axis and 0.4 up, then
                                        // turned into world coordinates. Because the prop's
                                        // heading was just set, the point follows the target's
                                        // facing.
                                        Vector3 offset = new Vector3(0.0f, -0.2f, 0.4f);
                                        float propx = targetprop[i].GetOffsetInWorldCoords(offset).X;
                                        float propy = targetprop[i].GetOffsetInWorldCoords(offset).Y;
                                        float propz = targetprop[i].GetOffsetInWorldCoords(offset).Z;
                                        // scenarios[132] starts at that seat point with the
                                        // target's heading. The continue then moves on to the next
                                        // target, since nothing below applies to a prop slot.
                                        Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, targets[i], scenarios[132], propx, propy, propz, targets[i].Heading, 0, false, true);
                                        continue;
                                    }


                                }
                                // This also ends the target's pass when the lounger does not exist
                                // after the spawn attempt, or when propstring names a different
                                // model.
                                continue;

                            }

                            // Target 1 uses scchoice[2] at its current heading, and like the
                            // others takes it only while in no scenario, its lounger's included.
                            if (i == 1)
                            {
                                if (!Function.Call<bool>(Hash.IS_PED_RUNNING, targets[i]) && !Function.Call<bool>(Hash.IS_PED_USING_ANY_SCENARIO, targets[i], 2))
                                {
                                    Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, targets[i], scenarios[scchoice[2]], targets[i].Position.X, targets[i].Position.Y, targets[i].Position.Z, targets[i].Heading, 0, false, false);
                                }
                            }
                            else if (mission == 5)
                            {
                                if (!Function.Call<bool>(Hash.IS_PED_RUNNING, targets[i]) && !Function.Call<bool>(Hash.IS_PED_USING_ANY_SCENARIO, targets[i], 2))
                                {
                                    // rand.Next(1, 3) returns 1 or 2, an even pick between
                                    // scenarios[22] and scenarios[65]. Both face a fixed heading
                                    // of 90 instead of the target's own.
                                    int scbanksbeach = rand.Next(1, 3);
                                    switch (scbanksbeach)
                                    {
                                        case 1:
                                            Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, targets[i], scenarios[22], targets[i].Position.X, targets[i].Position.Y, targets[i].Position.Z, 90f, 0, false, false);
                                            continue;
                                        case 2:
                                            Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, targets[i], scenarios[65], targets[i].Position.X, targets[i].Position.Y, targets[i].Position.Z, 90f, 0, false, false);
                                            continue;
                                        default:
                                            break;
                                    }
                                }
                            }
                            else
                            {
                                // Only targets at index 2 and up reach this branch, and only when
                                // mission is not 5 and propstring is "null".
                                if (!Function.Call<bool>(Hash.IS_PED_RUNNING, targets[i]))
                                {
                                    // The extra walking and running checks keep a target that is
                                    // still heading to a patrol point from being given a scenario
                                    // before it arrives.
                                    if (!Function.Call<bool>(Hash.IS_PED_USING_ANY_SCENARIO, targets[i], 2) && !targets[i].IsWalking && !targets[i].IsRunning)
                                    {

                                        // rand.Next(1, 14) yields 1 to 13, and each value has a
                                        // case. Twelve of them start a scenario in place at the
                                        // current heading. Case 8 walks to a patrol point instead,
                                        // a 1 in 13 chance.
                                        int sc = rand.Next(1, 14);
                                        switch (sc)
                                        {
                                            case 1:
                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, targets[i], scenarios[147], targets[i].Position.X, targets[i].Position.Y, targets[i].Position.Z, targets[i].Heading, 0, false, false);
                                                continue;
                                            case 2:
                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, targets[i], scenarios[2], targets[i].Position.X, targets[i].Position.Y, targets[i].Position.Z, targets[i].Heading, 0, false, false);
                                                continue;
                                            case 3:
                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, targets[i], scenarios[11], targets[i].Position.X, targets[i].Position.Y, targets[i].Position.Z, targets[i].Heading, 0, false, false);
                                                continue;
                                            case 4:
                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, targets[i], scenarios[53], targets[i].Position.X, targets[i].Position.Y, targets[i].Position.Z, targets[i].Heading, 0, false, false);
                                                continue;
                                            case 5:
                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, targets[i], scenarios[23], targets[i].Position.X, targets[i].Position.Y, targets[i].Position.Z, targets[i].Heading, 0, false, false);
                                                continue;
                                            case 6:
                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, targets[i], scenarios[13], targets[i].Position.X, targets[i].Position.Y, targets[i].Position.Z, targets[i].Heading, 0, false, false);
                                                continue;
                                            case 7:
                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, targets[i], scenarios[14], targets[i].Position.X, targets[i].Position.Y, targets[i].Position.Z, targets[i].Heading, 0, false, false);
                                                continue;
                                            case 8:
                                                // rand.Next(1, patrolsize) never returns 0 and stays
                                                // below patrolsize, so patrol[0] is never a
                                                // destination here.
                                                targets[i].Task.GoTo(patrol[rand.Next(1, patrolsize)]);
                                                continue;
                                            case 9:
                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, targets[i], scenarios[1], targets[i].Position.X, targets[i].Position.Y, targets[i].Position.Z, targets[i].Heading, 0, false, false);
                                                continue;
                                            case 10:
                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, targets[i], scenarios[133], targets[i].Position.X, targets[i].Position.Y, targets[i].Position.Z, targets[i].Heading, 0, false, false);
                                                continue;
                                            case 11:
                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, targets[i], scenarios[30], targets[i].Position.X, targets[i].Position.Y, targets[i].Position.Z, targets[i].Heading, 0, false, false);
                                                continue;
                                            case 12:
                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, targets[i], scenarios[34], targets[i].Position.X, targets[i].Position.Y, targets[i].Position.Z, targets[i].Heading, 0, false, false);
                                                continue;
                                            case 13:
                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, targets[i], scenarios[47], targets[i].Position.X, targets[i].Position.Y, targets[i].Position.Z, targets[i].Heading, 0, false, false);
                                                // Case 13 uses break instead of continue. Nothing
                                                // follows the switch in this pass, so the effect is
                                                // the same.
                                                break;
                                            default:
                                                continue;

                                        }
                                    }



                                }
                            }
                        }

                    }

                }

            }

            // Guards are handled after all targets, in index order. The alert and scenariocounter
            // checks inside run once per guard, so a change made while handling one guard applies
            // to the guards after it in the same call.
            for (int i = 0; i < guardsize; i++)
            {
                if (Entity.Exists(guards[i]))
                {
                    // A guard more than 400 units from center is only sent running back to center
                    // on this call, whether or not alert is set.
                    if (guards[i].Position.DistanceTo(center) > 400f)
                    {
                        guards[i].Task.RunTo(center);
                    }
                    else
                    {
                        // Within 400 units, the alert drill takes priority over both the patrol
                        // branch and the scenario branch for every guard index.
                        if (alert)
                        {


                            // Once scenariocounter is above 1750 while alert is set, the first
                            // guard to reach this point ends the alert for every guard after it.
                            // deadguard is deleted only if the player cannot see it, and alert is
                            // cleared either way. The counter itself is not reset here, and this
                            // guard still finishes its drill below.
                            if (scenariocounter > 1750)
                            {
                                if (Entity.Exists(deadguard))
                                {
                                    if (!deadguard.IsOnScreen || deadguard.IsOccluded)
                                    {
                                        deadguard.MarkAsNoLongerNeeded();
                                        deadguard.Delete();
                                    }
                                }
                                alert = false;
                            }
                            // An unarmed guard is given a pistol with 100 rounds and equips it at
                            // once. A guard that already holds a weapon keeps it.
                            if (guards[i].Weapons.Current.Hash == WeaponHash.Unarmed)
                            {
                                guards[i].Weapons.Give(WeaponHash.Pistol, 100, true, false);
                            }
                            // randdrill is 1 to 9. A roll of 2 (1 in 9) clears the guard's tasks
                            // and sets it guarding a nearby point. Otherwise, if the guard stands
                            // still, 7 to 9 sends it toward a target and 3 to 6 toward a patrol
                            // point, both while aiming at a nearby point; 1 walks it to a patrol
                            // point.
                            int randdrill = rand.Next(1, 10);

                            if (randdrill == 2)
                            {
                                // Tasks are cleared first, so the guard drops any move in progress
                                // and takes the guard task at once.
                                guards[i].Task.ClearAll();
                                // The guard point is shifted from the guard by rand.Next(-10, 10),
                                // which gives -10 to 9, on X and Y, and by -1 to 1 on Z. Example:
                                // a guard at (100, 50, 20) that rolls 3, -7 and 1 guards (103, 43,
                                // 21).
                                Function.Call(Hash.TASK_GUARD_CURRENT_POSITION, guards[i], guards[i].Position.X + rand.Next(-10, 10), guards[i].Position.Y + rand.Next(-10, 10), guards[i].Position.Z + rand.Next(-1, 2), -1, 0, false);


                            }
                            else if (!Function.Call<bool>(Hash.IS_PED_RUNNING, guards[i]) && !guards[i].IsWalking && !guards[i].IsRunning && !guards[i].IsSprinting)
                            {
                                // Only a guard standing still gets a new move here. One that is
                                // already walking, running or sprinting keeps its current task
                                // unless it rolled 2.
                                if (randdrill > 6)
                                {
                                    // rand.Next(1, targetsize) never picks target 0, so the guard
                                    // heads for one of the other targets. If the ped in the chosen
                                    // slot is gone, the guard gets no task on this call.
                                    int alertspray = rand.Next(1, targetsize);
                                    if (Entity.Exists(targets[alertspray]))
                                    {
                                        // The aim point uses the same random shift as the guard
                                        // roll: up to 10 units on X and Y and 1 on Z from the
                                        // guard's own position.
                                        Function.Call(Hash.TASK_GO_TO_COORD_WHILE_AIMING_AT_COORD, guards[i], targets[alertspray].Position.X, targets[alertspray].Position.Y, targets[alertspray].Position.Z, guards[i].Position.X + rand.Next(-10, 10), guards[i].Position.Y + rand.Next(-10, 10), guards[i].Position.Z + rand.Next(-1, 2), 1.0f, false, 2.0f, 0.5f, true, 0, 3337513984f);
                                    }
                                }
                                else if (randdrill > 2)
                                {
                                    // As in the other patrol picks, patrol[0] is never chosen as
                                    // the destination.
                                    int alertpatrol = rand.Next(1, patrolsize);
                                    Function.Call(Hash.TASK_GO_TO_COORD_WHILE_AIMING_AT_COORD, guards[i], patrol[alertpatrol].X, patrol[alertpatrol].Y, patrol[alertpatrol].Z, guards[i].Position.X + rand.Next(-10, 10), guards[i].Position.Y + rand.Next(-10, 10), guards[i].Position.Z + rand.Next(-1, 2), 1.0f, false, 2.0f, 0.5f, true, 0, 3337513984f);
                                }
                                else
                                {
                                    // A roll of 1 walks the guard without aiming, to a spot within
                                    // 2 units of a random patrol point.
                                    guards[i].Task.GoTo(patrol[rand.Next(1, patrolsize)].Around(2f));
                                }
                            }




                        }
                        else if (i > 14)
                        {
                            // Guards above index 14 patrol whenever alert is not set. This test
                            // comes before the scchoice[0] check, so they patrol even when
                            // scchoice[0] is 0. A guard standing still is sent toward a random
                            // patrol point.
                            if (!guards[i].IsWalking && !guards[i].IsRunning && !guards[i].IsSprinting)
                            {
                                // The loop breaks after its first pass, so only one GoTo is
                                // issued, and the loop index j is not used.
                                for (int j = 0; j < patrolsize; j++)
                                {
                                    guards[i].Task.GoTo(patrol[rand.Next(1, patrolsize)].Around(2f));
                                    break;
                                }
                            }
                            else
                            {
                                // rand.Next(1, 7) gives 1 to 6, so with a 1 in 6 chance per call a
                                // moving guard looks at a random guard, possibly itself, for 4000
                                // ms, if that guard exists.
                                if (rand.Next(1, 7) == 4)
                                {
                                    int lookguard = rand.Next(0, guardsize);
                                    if (Entity.Exists(guards[lookguard]))
                                    {
                                        guards[i].Task.LookAt(guards[lookguard], 4000);
                                    }
                                }
                            }
                        }
                        else if (scchoice[0] != 0)
                        {

                            // Once scenariocounter passes 1800, every existing guard the player
                            // cannot see has its tasks cleared so it can take a new scenario, and
                            // the counter restarts at 0. The first idle guard to get here does this
                            // for all guards.
                            if (scenariocounter > 1800)
                            {
                                for (int j = 0; j < guardsize; j++)
                                {


                                    if (Entity.Exists(guards[j]) && (guards[j].IsOccluded || !guards[j].IsOnScreen))
                                    {
                                        guards[j].Task.ClearAll();
                                    }
                                }
                                scenariocounter = 0;
                            }




                            // Guards 0, 1 and 2 each face their own fixed heading, guardheading1
                            // to guardheading3, instead of their current one. Guard 0 uses
                            // scchoice[0], which is nonzero in this branch.
                            if (i == 0)
                            {
                                if (!Function.Call<bool>(Hash.IS_PED_RUNNING, guards[i]) && !Function.Call<bool>(Hash.IS_PED_USING_ANY_SCENARIO, guards[i], 2))
                                {
                                    Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, guards[i], scenarios[scchoice[0]], guards[i].Position.X, guards[i].Position.Y, guards[i].Position.Z, guardheading1, 0, false, false);
                                }
                            }
                            else if (i == 1)
                            {
                                if (!Function.Call<bool>(Hash.IS_PED_RUNNING, guards[i]) && !Function.Call<bool>(Hash.IS_PED_USING_ANY_SCENARIO, guards[i], 2))
                                {
                                    // rand.Next(3, 5) picks scchoice[3] or scchoice[4], drawn anew
                                    // each time the scenario is issued.
                                    Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, guards[i], scenarios[scchoice[rand.Next(3, 5)]], guards[i].Position.X, guards[i].Position.Y, guards[i].Position.Z, guardheading2, 0, false, false);
                                }
                            }
                            else if (i == 2)
                            {
                                // Like guard 1, guard 2 takes a new scenario only while it is
                                // neither running nor in one.
                                if (!Function.Call<bool>(Hash.IS_PED_RUNNING, guards[i]) && !Function.Call<bool>(Hash.IS_PED_USING_ANY_SCENARIO, guards[i], 2))
                                {
                                    Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, guards[i], scenarios[scchoice[rand.Next(3, 5)]], guards[i].Position.X, guards[i].Position.Y, guards[i].Position.Z, guardheading3, 0, false, false);
                                }
                            }

                            else
                            {
                                // Guards 3 to 14 in no scenario first look for a nearby seat and
                                // fall back to the random scenario table only if none is free.
                                if (!Function.Call<bool>(Hash.IS_PED_RUNNING, guards[i]) && !Function.Call<bool>(Hash.IS_PED_USING_ANY_SCENARIO, guards[i], 2))
                                {
                                    // The first seathash model found within 3 units with no other
                                    // ped on it settles this guard's pass. The random table below
                                    // runs only when no listed model qualifies, and an occupied
                                    // model just moves the search on to the next one.
                                    for (int j = 0; j < seathash.Length; j++)
                                    {
                                        // Models are tried in seathash order within 3 units of the
                                        // guard, the radius the lookup below uses, so the earliest
                                        // listed model that is present and free wins.
                                        if (Function.Call<bool>(Hash.DOES_OBJECT_OF_TYPE_EXIST_AT_COORDS, seathash[j], guards[i].Position.X, guards[i].Position.Y, guards[i].Position.Z, 3f))
                                        {
                                            // A seat counts as free when no ped is within 1 unit
                                            // of the object's position, or when the closest ped is
                                            // this guard itself. The closest object is looked up
                                            // once for each side of the test.
                                            if ((World.GetClosestPed(Function.Call<Prop>(Hash.GET_CLOSEST_OBJECT_OF_TYPE, guards[i].Position.X, guards[i].Position.Y, guards[i].Position.Z, 3f, seathash[j], 0, 0, 1).Position, 1f) == null) || (World.GetClosestPed(Function.Call<Prop>(Hash.GET_CLOSEST_OBJECT_OF_TYPE, guards[i].Position.X, guards[i].Position.Y, guards[i].Position.Z, 3f, seathash[j], 0, 0, 1).Position, 1f) == guards[i]))
                                            {
                                                // The chosen object is fetched again and kept in
                                                // guardprop[i]. The existence check below covers a
                                                // lookup that returns no object.
                                                guardprop[i] = Function.Call<Prop>(Hash.GET_CLOSEST_OBJECT_OF_TYPE, guards[i].Position.X, guards[i].Position.Y, guards[i].Position.Z, 3f, seathash[j], 0, 0, 0);
                                                if (Entity.Exists(guardprop[i]))
                                                {
                                                    // Collision on the seat object is switched off
                                                    // before the guard is placed on it, as with the
                                                    // target's lounger.
                                                    Function.Call(Hash.SET_ENTITY_COLLISION, guardprop[i], false, false);
                                                    // Each listed model gets its own turn, offset and
                                                    // scenario. The numbers are compared with
                                                    // seathash[j] as they stand.
                                                    if (seathash[j] == 1715961520)
                                                    {

                                                        // This model is turned a quarter turn from the
                                                        // guard: a heading of 200 gives 110, and a heading
                                                        // of 100 gives 190.
                                                        if (guards[i].Heading > 180f)
                                                        {
                                                            guardprop[i].Heading = guards[i].Heading - 90f;
                                                        }
                                                        else
                                                        {
                                                            guardprop[i].Heading = guards[i].Heading + 90f;
                                                        }
                                                        // The sit point is 0.2 units straight up in the
                                                        // object's frame, and scenarios[58] starts there
                                                        // with the guard's heading.
                                                        Vector3 offset = new Vector3(0.0f, 0.0f, 0.2f);
                                                        float propx = guardprop[i].GetOffsetInWorldCoords(offset).X;
                                                        float propy = guardprop[i].GetOffsetInWorldCoords(offset).Y;
                                                        float propz = guardprop[i].GetOffsetInWorldCoords(offset).Z;
                                                        Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, guards[i], scenarios[58], propx, propy, propz, guards[i].Heading, 0, false, false);
                                                        // This ends only this guard's pass, as does each
                                                        // goto in the seat branches below, so the guards
                                                        // after it still get their orders.
                                                        goto nextguard;
                                                    }
                                                    else if (seathash[j] == 2017293393)
                                                    {

                                                        // This model is turned half a turn from the guard,
                                                        // as with the target lounger: a heading of 300 gives
                                                        // 120.
                                                        if (guards[i].Heading > 180f)
                                                        {
                                                            guardprop[i].Heading = guards[i].Heading - 180f;
                                                        }
                                                        else
                                                        {
                                                            guardprop[i].Heading = guards[i].Heading + 180f;
                                                        }
                                                        // The offset here is 0.2 forward and 0.4 up in the
                                                        // object's frame. That is the same height as the
                                                        // target lounger but on the other side along Y, and
                                                        // the same scenarios[132] is used.
                                                        Vector3 offset = new Vector3(0.0f, 0.2f, 0.4f);
                                                        float propx = guardprop[i].GetOffsetInWorldCoords(offset).X;
                                                        float propy = guardprop[i].GetOffsetInWorldCoords(offset).Y;
                                                        float propz = guardprop[i].GetOffsetInWorldCoords(offset).Z;
                                                        Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, guards[i], scenarios[132], propx, propy, propz, guards[i].Heading, 0, false, false);
                                                        goto nextguard;
                                                    }
                                                    else if (seathash[j] == 525667351)
                                                    {
                                                        // For this model the guard is turned, not the
                                                        // object. The guard's heading becomes the object's
                                                        // heading plus or minus 180, so the guard faces away
                                                        // from the object's forward direction. Example: an
                                                        // object heading of 30 sets the guard to 210.
                                                        if (guardprop[i].Heading > 180f)
                                                        {
                                                            guards[i].Heading = guardprop[i].Heading - 180f;
                                                        }
                                                        else
                                                        {
                                                            guards[i].Heading = guardprop[i].Heading + 180f;
                                                        }
                                                        // The scenario point is 0.5 units straight up in the
                                                        // object's own frame.
                                                        Vector3 offsetwall = new Vector3(0.0f, 0.0f, 0.5f);
                                                        float propx = guardprop[i].GetOffsetInWorldCoords(offsetwall).X;
                                                        float propy = guardprop[i].GetOffsetInWorldCoords(offsetwall).Y;
                                                        float propz = guardprop[i].GetOffsetInWorldCoords(offsetwall).Z;
                                                        // rand.Next(0, 5) yields 0 to 4, which pick
                                                        // scenarios[119] to scenarios[123] in order with
                                                        // equal odds, all at the guard's new heading.
                                                        int wallrand = rand.Next(0, 5);
                                                        switch (wallrand)
                                                        {
                                                            case 0:
                                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, guards[i], scenarios[119], propx, propy, propz, guards[i].Heading, 0, false, false);
                                                                goto nextguard;
                                                            case 1:
                                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, guards[i], scenarios[120], propx, propy, propz, guards[i].Heading, 0, false, false);
                                                                goto nextguard;
                                                            case 2:
                                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, guards[i], scenarios[121], propx, propy, propz, guards[i].Heading, 0, false, false);
                                                                goto nextguard;
                                                            case 3:
                                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, guards[i], scenarios[122], propx, propy, propz, guards[i].Heading, 0, false, false);
                                                                goto nextguard;
                                                            case 4:
                                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, guards[i], scenarios[123], propx, propy, propz, guards[i].Heading, 0, false, false);
                                                                goto nextguard;
                                                            default:
                                                                goto nextguard;

                                                        }



                                                    }


                                                }

                                                // Reached when a free seat was found but the closest
                                                // object is gone, or is a model none of the branches
                                                // above handle. This also ends this guard's pass
                                                // instead of trying the next seat model or the
                                                // random table.
                                                goto nextguard;
                                            }
                                        }
                                    }
                                    // Reached only when no listed seat model was free. A guard
                                    // that is still walking or running is left alone; otherwise it
                                    // draws from the same 13-way table the targets use.
                                    if (!guards[i].IsWalking && !guards[i].IsRunning)
                                    {
                                        // rand.Next(1, 14) gives 1 to 13. Every value except 8
                                        // starts a scenario in place at the current heading, and 8
                                        // walks to a patrol point other than patrol[0].
                                        int sc = rand.Next(1, 14);
                                        switch (sc)
                                        {
                                            case 1:
                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, guards[i], scenarios[147], guards[i].Position.X, guards[i].Position.Y, guards[i].Position.Z, guards[i].Heading, 0, false, false);
                                                continue;
                                            case 2:
                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, guards[i], scenarios[2], guards[i].Position.X, guards[i].Position.Y, guards[i].Position.Z, guards[i].Heading, 0, false, false);
                                                continue;
                                            case 3:
                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, guards[i], scenarios[11], guards[i].Position.X, guards[i].Position.Y, guards[i].Position.Z, guards[i].Heading, 0, false, false);
                                                continue;
                                            case 4:
                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, guards[i], scenarios[53], guards[i].Position.X, guards[i].Position.Y, guards[i].Position.Z, guards[i].Heading, 0, false, false);
                                                continue;
                                            case 5:
                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, guards[i], scenarios[23], guards[i].Position.X, guards[i].Position.Y, guards[i].Position.Z, guards[i].Heading, 0, false, false);
                                                continue;
                                            case 6:
                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, guards[i], scenarios[13], guards[i].Position.X, guards[i].Position.Y, guards[i].Position.Z, guards[i].Heading, 0, false, false);
                                                continue;
                                            case 7:
                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, guards[i], scenarios[14], guards[i].Position.X, guards[i].Position.Y, guards[i].Position.Z, guards[i].Heading, 0, false, false);
                                                continue;
                                            case 8:
                                                guards[i].Task.GoTo(patrol[rand.Next(1, patrolsize)]);
                                                continue;
                                            case 9:
                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, guards[i], scenarios[1], guards[i].Position.X, guards[i].Position.Y, guards[i].Position.Z, guards[i].Heading, 0, false, false);
                                                continue;
                                            case 10:
                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, guards[i], scenarios[133], guards[i].Position.X, guards[i].Position.Y, guards[i].Position.Z, guards[i].Heading, 0, false, false);
                                                continue;
                                            case 11:
                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, guards[i], scenarios[30], guards[i].Position.X, guards[i].Position.Y, guards[i].Position.Z, guards[i].Heading, 0, false, false);
                                                continue;
                                            case 12:
                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, guards[i], scenarios[34], guards[i].Position.X, guards[i].Position.Y, guards[i].Position.Z, guards[i].Heading, 0, false, false);
                                                continue;
                                            case 13:
                                                Function.Call(Hash.TASK_START_SCENARIO_AT_POSITION, guards[i], scenarios[47], guards[i].Position.X, guards[i].Position.Y, guards[i].Position.Z, guards[i].Heading, 0, false, false);
                                                // The break leaves the switch and falls through to
                                                // the end of this guard's pass, the same place that
                                                // continue and goto nextguard reach.
                                                break;
                                            default:
                                                continue;

                                        }
                                    }
                                }


                            }
                        }
                    }
                }
            // Every goto nextguard lands on this empty statement at the end of the loop body, so
            // control moves on to the next guard index.
            nextguard:;
            }
        }
 }
}
