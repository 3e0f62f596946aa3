-- The stored procedures as PostgreSQL functions. The SQL Server stand-in runs an RPC call of
-- procedure X with inputs @a, @b and outputs @c, @d as SELECT * FROM x(a => ..., b => ...) and
-- takes each output parameter from the result column of the same name.

-- CreditAcc(@UserId, @debits, @cntSMS, @par; out @maxallowed, @credit, @res)
-- maxallowed is the user's MaxAllowedSMS; credit the balance (AllowedSMS) after the call.
-- par 1: take debits from AllowedSMS if that leaves it at 0 or more (res 0), else change nothing
--        (res 1, credit the negative balance it would have left). 0 debits only reads it.
-- par 2: add debits to AllowedSMS (units handed back; res 0).
-- par 0: send cntSMS messages costing debits: res 2 when MaxAllowedSMS < cntSMS, res 1 when
--        AllowedSMS < debits (no change in either case), else take the debits (res 0).
-- Any other par changes nothing (res 1). An unknown user changes nothing: res 1, credit -1,
-- maxallowed 0.
create function creditacc(userid varchar, debits int, cntsms int, par int,
                          out maxallowed int, out credit int, out res int)
language plpgsql as $$
declare
    bal int;
begin
    select u.allowedsms, u.maxallowedsms into bal, maxallowed
      from users u where u.uid = creditacc.userid for update;
    if not found then
        maxallowed := 0;
        credit := -1;
        res := 1;
        return;
    end if;

    credit := bal;
    res := 0;
    if par = 1 then
        credit := bal - debits;
        if credit < 0 then
            res := 1;
        elsif debits <> 0 then
            update users set allowedsms = credit where uid = creditacc.userid;
        end if;
    elsif par = 2 then
        credit := bal + debits;
        update users set allowedsms = credit where uid = creditacc.userid;
    elsif par = 0 then
        if maxallowed < cntsms then
            res := 2;
        elsif bal < debits then
            res := 1;
        else
            credit := bal - debits;
            update users set allowedsms = credit where uid = creditacc.userid;
        end if;
    else
        res := 1;
    end if;
end;
$$;

-- InsertUnitHistory(@TransferFrom, @TransferTo, @TransferedUnits; out @RefNumb)
-- Records a unit transfer made through the web portal; refnumb is the new row's id.
create function insertunithistory(transferfrom varchar, transferto varchar, transferedunits int,
                                  out refnumb int)
language plpgsql as $$
begin
    insert into transferhistory (transferfrom, transferto, transferedunits, dateoftransfer, interface)
    values (insertunithistory.transferfrom, insertunithistory.transferto,
            insertunithistory.transferedunits, localtimestamp, 'Web')
    returning id into refnumb;
end;
$$;
